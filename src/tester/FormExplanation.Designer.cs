namespace tester
{
    partial class FormExplanation
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.richTextBox_exp = new System.Windows.Forms.RichTextBox();
            this.button1 = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // richTextBox_exp
            // 
            this.richTextBox_exp.Font = new System.Drawing.Font("ＭＳ ゴシック", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.richTextBox_exp.Location = new System.Drawing.Point(12, 12);
            this.richTextBox_exp.Name = "richTextBox_exp";
            this.richTextBox_exp.ReadOnly = true;
            this.richTextBox_exp.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth;
            this.richTextBox_exp.Size = new System.Drawing.Size(558, 250);
            this.richTextBox_exp.TabIndex = 10;
            this.richTextBox_exp.Text = "";
            this.richTextBox_exp.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.richTextBox_exp_LinkClicked);
            // 
            // button1
            // 
            this.button1.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button1.Location = new System.Drawing.Point(496, 268);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(74, 31);
            this.button1.TabIndex = 0;
            this.button1.Text = "OK";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // FormExplanation
            // 
            this.AcceptButton = this.button1;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(580, 303);
            this.Controls.Add(this.button1);
            this.Controls.Add(this.richTextBox_exp);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormExplanation";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.RichTextBox richTextBox_exp;
        private System.Windows.Forms.Button button1;
    }
}
