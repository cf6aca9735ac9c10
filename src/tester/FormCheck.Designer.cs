namespace tester
{
	partial class FormCheck
	{
		/// <summary>
		/// Designer variable.
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		/// <summary>
		/// dispose.
		/// </summary>
		/// <param name="disposing">set true when disposing</param>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (components != null))
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region initialize

		/// <summary>
		/// Initializer
		/// </summary>
		private void InitializeComponent()
		{
			this.label1 = new System.Windows.Forms.Label();
			this.comboBox_result = new System.Windows.Forms.ComboBox();
			this.button_ok = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.AutoSize = true;
			this.label1.Location = new System.Drawing.Point(8, 9);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(195, 12);
			this.label1.TabIndex = 0;
			this.label1.Text = "記述問題の正答結果を登録してください";
			// 
			// comboBox_result
			// 
			this.comboBox_result.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.comboBox_result.FormattingEnabled = true;
			this.comboBox_result.Location = new System.Drawing.Point(10, 29);
			this.comboBox_result.Name = "comboBox_result";
			this.comboBox_result.Size = new System.Drawing.Size(185, 20);
			this.comboBox_result.TabIndex = 1;
			// 
			// button_ok
			// 
			this.button_ok.Location = new System.Drawing.Point(138, 55);
			this.button_ok.Name = "button_ok";
			this.button_ok.Size = new System.Drawing.Size(64, 26);
			this.button_ok.TabIndex = 2;
			this.button_ok.Text = "OK";
			this.button_ok.UseVisualStyleBackColor = true;
			this.button_ok.Click += new System.EventHandler(this.button_ok_Click);
			// 
			// FormCheck
			// 
			this.AcceptButton = this.button_ok;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.ClientSize = new System.Drawing.Size(207, 86);
			this.Controls.Add(this.button_ok);
			this.Controls.Add(this.comboBox_result);
			this.Controls.Add(this.label1);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "FormCheck";
			this.Text = "正答結果の確認";
			this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FormCheck_FormClosed);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ComboBox comboBox_result;
		private System.Windows.Forms.Button button_ok;
	}
}
