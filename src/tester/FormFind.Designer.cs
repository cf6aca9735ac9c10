namespace tester
{
    partial class FormFind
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
            this.label_result = new System.Windows.Forms.Label();
            this.checkBox_right = new System.Windows.Forms.CheckBox();
            this.checkBox_harf = new System.Windows.Forms.CheckBox();
            this.checkBox_zero = new System.Windows.Forms.CheckBox();
            this.label_kind = new System.Windows.Forms.Label();
            this.textBox_kind = new System.Windows.Forms.TextBox();
            this.label_id = new System.Windows.Forms.Label();
            this.textBox_id = new System.Windows.Forms.TextBox();
            this.label_author = new System.Windows.Forms.Label();
            this.textBox_author = new System.Windows.Forms.TextBox();
            this.label_tag = new System.Windows.Forms.Label();
            this.textBox_tag = new System.Windows.Forms.TextBox();
            this.label_note = new System.Windows.Forms.Label();
            this.button_ok = new System.Windows.Forms.Button();
            this.button_cancel = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // label_result
            // 
            this.label_result.AutoSize = true;
            this.label_result.Location = new System.Drawing.Point(12, 15);
            this.label_result.Name = "label_result";
            this.label_result.TabIndex = 0;
            this.label_result.Text = "成績";
            // 
            // checkBox_right
            // 
            this.checkBox_right.AutoSize = true;
            this.checkBox_right.Location = new System.Drawing.Point(70, 12);
            this.checkBox_right.Name = "checkBox_right";
            this.checkBox_right.TabIndex = 1;
            this.checkBox_right.Text = "○";
            this.checkBox_right.UseVisualStyleBackColor = true;
            // 
            // checkBox_harf
            // 
            this.checkBox_harf.AutoSize = true;
            this.checkBox_harf.Location = new System.Drawing.Point(120, 12);
            this.checkBox_harf.Name = "checkBox_harf";
            this.checkBox_harf.TabIndex = 2;
            this.checkBox_harf.Text = "△";
            this.checkBox_harf.UseVisualStyleBackColor = true;
            // 
            // checkBox_zero
            // 
            this.checkBox_zero.AutoSize = true;
            this.checkBox_zero.Location = new System.Drawing.Point(170, 12);
            this.checkBox_zero.Name = "checkBox_zero";
            this.checkBox_zero.TabIndex = 3;
            this.checkBox_zero.Text = "×";
            this.checkBox_zero.UseVisualStyleBackColor = true;
            // 
            // label_kind
            // 
            this.label_kind.AutoSize = true;
            this.label_kind.Location = new System.Drawing.Point(12, 43);
            this.label_kind.Name = "label_kind";
            this.label_kind.TabIndex = 4;
            this.label_kind.Text = "種別";
            // 
            // textBox_kind
            // 
            this.textBox_kind.Location = new System.Drawing.Point(70, 40);
            this.textBox_kind.Name = "textBox_kind";
            this.textBox_kind.Size = new System.Drawing.Size(238, 19);
            this.textBox_kind.TabIndex = 5;
            // 
            // label_id
            // 
            this.label_id.AutoSize = true;
            this.label_id.Location = new System.Drawing.Point(12, 69);
            this.label_id.Name = "label_id";
            this.label_id.TabIndex = 6;
            this.label_id.Text = "ID";
            // 
            // textBox_id
            // 
            this.textBox_id.Location = new System.Drawing.Point(70, 66);
            this.textBox_id.Name = "textBox_id";
            this.textBox_id.Size = new System.Drawing.Size(238, 19);
            this.textBox_id.TabIndex = 7;
            // 
            // label_author
            // 
            this.label_author.AutoSize = true;
            this.label_author.Location = new System.Drawing.Point(12, 95);
            this.label_author.Name = "label_author";
            this.label_author.TabIndex = 8;
            this.label_author.Text = "著者";
            // 
            // textBox_author
            // 
            this.textBox_author.Location = new System.Drawing.Point(70, 92);
            this.textBox_author.Name = "textBox_author";
            this.textBox_author.Size = new System.Drawing.Size(238, 19);
            this.textBox_author.TabIndex = 9;
            // 
            // label_tag
            // 
            this.label_tag.AutoSize = true;
            this.label_tag.Location = new System.Drawing.Point(12, 121);
            this.label_tag.Name = "label_tag";
            this.label_tag.TabIndex = 10;
            this.label_tag.Text = "タグ";
            // 
            // textBox_tag
            // 
            this.textBox_tag.Location = new System.Drawing.Point(70, 118);
            this.textBox_tag.Name = "textBox_tag";
            this.textBox_tag.Size = new System.Drawing.Size(238, 19);
            this.textBox_tag.TabIndex = 11;
            // 
            // label_note
            // 
            this.label_note.AutoSize = true;
            this.label_note.Location = new System.Drawing.Point(12, 147);
            this.label_note.Name = "label_note";
            this.label_note.TabIndex = 12;
            this.label_note.Text = "複数の条件は「,」で区切ります。空欄は絞り込みません。";
            // 
            // button_ok
            // 
            this.button_ok.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.button_ok.Location = new System.Drawing.Point(152, 170);
            this.button_ok.Name = "button_ok";
            this.button_ok.Size = new System.Drawing.Size(75, 26);
            this.button_ok.TabIndex = 13;
            this.button_ok.Text = "OK";
            this.button_ok.UseVisualStyleBackColor = true;
            this.button_ok.Click += new System.EventHandler(this.button_ok_Click);
            // 
            // button_cancel
            // 
            this.button_cancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.button_cancel.Location = new System.Drawing.Point(233, 170);
            this.button_cancel.Name = "button_cancel";
            this.button_cancel.Size = new System.Drawing.Size(75, 26);
            this.button_cancel.TabIndex = 14;
            this.button_cancel.Text = "キャンセル";
            this.button_cancel.UseVisualStyleBackColor = true;
            this.button_cancel.Click += new System.EventHandler(this.button_cancel_Click);
            // 
            // FormFind
            // 
            this.AcceptButton = this.button_ok;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.button_cancel;
            this.ClientSize = new System.Drawing.Size(320, 204);
            this.Controls.Add(this.label_result);
            this.Controls.Add(this.checkBox_right);
            this.Controls.Add(this.checkBox_harf);
            this.Controls.Add(this.checkBox_zero);
            this.Controls.Add(this.label_kind);
            this.Controls.Add(this.textBox_kind);
            this.Controls.Add(this.label_id);
            this.Controls.Add(this.textBox_id);
            this.Controls.Add(this.label_author);
            this.Controls.Add(this.textBox_author);
            this.Controls.Add(this.label_tag);
            this.Controls.Add(this.textBox_tag);
            this.Controls.Add(this.label_note);
            this.Controls.Add(this.button_ok);
            this.Controls.Add(this.button_cancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "FormFind";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "問題の絞り込み";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        private System.Windows.Forms.Label label_result;
        private System.Windows.Forms.CheckBox checkBox_right;
        private System.Windows.Forms.CheckBox checkBox_harf;
        private System.Windows.Forms.CheckBox checkBox_zero;
        private System.Windows.Forms.Label label_kind;
        private System.Windows.Forms.TextBox textBox_kind;
        private System.Windows.Forms.Label label_id;
        private System.Windows.Forms.TextBox textBox_id;
        private System.Windows.Forms.Label label_author;
        private System.Windows.Forms.TextBox textBox_author;
        private System.Windows.Forms.Label label_tag;
        private System.Windows.Forms.TextBox textBox_tag;
        private System.Windows.Forms.Label label_note;
        private System.Windows.Forms.Button button_ok;
        private System.Windows.Forms.Button button_cancel;
    }
}
