namespace tester
{
    partial class FormMain
    {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// 使用中のリソースをすべてクリーンアップします。
        /// </summary>
        /// <param name="disposing">マネージ リソースが破棄される場合 true、破棄されない場合は false です。</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent()
        {
            this.menuStrip1 = new System.Windows.Forms.MenuStrip();
            this.File_FToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Read_Question_RToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Export_Question_ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Export_Result_ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.quitXToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Question_ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Run_ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Quit_ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Find_ToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
            this.Help_HToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.Version_ToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.tabControl1 = new System.Windows.Forms.TabControl();
            this.tabPage1 = new System.Windows.Forms.TabPage();
            this.checkBox_answerCheck = new System.Windows.Forms.CheckBox();
            this.button_hint = new System.Windows.Forms.Button();
            this.button_next = new System.Windows.Forms.Button();
            this.richTextBox_question = new System.Windows.Forms.RichTextBox();
            this.textBox_progress = new System.Windows.Forms.TextBox();
            this.label5 = new System.Windows.Forms.Label();
            this.textBox_author = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.textBox_no = new System.Windows.Forms.TextBox();
            this.label3 = new System.Windows.Forms.Label();
            this.textBox_title = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.tabPage2 = new System.Windows.Forms.TabPage();
            this.button1 = new System.Windows.Forms.Button();
            this.listView_qusItem = new System.Windows.Forms.ListView();
            this.columnHeader4 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader1 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader2 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader3 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader6 = new System.Windows.Forms.ColumnHeader();
            this.columnHeader7 = new System.Windows.Forms.ColumnHeader();
            this.menuStrip1.SuspendLayout();
            this.tabControl1.SuspendLayout();
            this.tabPage1.SuspendLayout();
            this.tabPage2.SuspendLayout();
            this.SuspendLayout();
            // 
            // menuStrip1
            // 
            this.menuStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.File_FToolStripMenuItem,
            this.Question_ToolStripMenuItem,
            this.Help_HToolStripMenuItem});
            this.menuStrip1.Location = new System.Drawing.Point(0, 0);
            this.menuStrip1.Name = "menuStrip1";
            this.menuStrip1.Size = new System.Drawing.Size(606, 26);
            this.menuStrip1.TabIndex = 0;
            this.menuStrip1.Text = "menuStrip1";
            // 
            // File_FToolStripMenuItem
            // 
            this.File_FToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Read_Question_RToolStripMenuItem,
            this.Export_Question_ToolStripMenuItem,
            this.Export_Result_ToolStripMenuItem1,
            this.quitXToolStripMenuItem});
            this.File_FToolStripMenuItem.Name = "File_FToolStripMenuItem";
            this.File_FToolStripMenuItem.Size = new System.Drawing.Size(85, 22);
            this.File_FToolStripMenuItem.Text = "ファイル(&F)";
            // 
            // Read_Question_RToolStripMenuItem
            // 
            this.Read_Question_RToolStripMenuItem.Name = "Read_Question_RToolStripMenuItem";
            this.Read_Question_RToolStripMenuItem.Size = new System.Drawing.Size(189, 22);
            this.Read_Question_RToolStripMenuItem.Text = "問題の読込(&R)";
            this.Read_Question_RToolStripMenuItem.Click += new System.EventHandler(this.Read_Question_ToolStripMenuItem_Click);
            // 
            // Export_Question_ToolStripMenuItem
            // 
            this.Export_Question_ToolStripMenuItem.Enabled = false;
            this.Export_Question_ToolStripMenuItem.Name = "Export_Question_ToolStripMenuItem";
            this.Export_Question_ToolStripMenuItem.Size = new System.Drawing.Size(189, 22);
            this.Export_Question_ToolStripMenuItem.Text = "問題の出力(&W)";
            this.Export_Question_ToolStripMenuItem.Click += new System.EventHandler(this.Export_Question_ToolStripMenuItem_Click);
            // 
            // Export_Result_ToolStripMenuItem1
            // 
            this.Export_Result_ToolStripMenuItem1.Enabled = false;
            this.Export_Result_ToolStripMenuItem1.Name = "Export_Result_ToolStripMenuItem1";
            this.Export_Result_ToolStripMenuItem1.Size = new System.Drawing.Size(189, 22);
            this.Export_Result_ToolStripMenuItem1.Text = "テスト結果の出力(&E)";
            this.Export_Result_ToolStripMenuItem1.Click += new System.EventHandler(this.Export_Result_ToolStripMenuItem1_Click);
            // 
            // quitXToolStripMenuItem
            // 
            this.quitXToolStripMenuItem.Name = "quitXToolStripMenuItem";
            this.quitXToolStripMenuItem.Size = new System.Drawing.Size(189, 22);
            this.quitXToolStripMenuItem.Text = "終了(&X)";
            this.quitXToolStripMenuItem.Click += new System.EventHandler(this.quitXToolStripMenuItem_Click);
            // 
            // Question_ToolStripMenuItem
            // 
            this.Question_ToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Run_ToolStripMenuItem,
            this.Quit_ToolStripMenuItem,
            this.Find_ToolStripMenuItem1});
            this.Question_ToolStripMenuItem.Enabled = false;
            this.Question_ToolStripMenuItem.Name = "Question_ToolStripMenuItem";
            this.Question_ToolStripMenuItem.Size = new System.Drawing.Size(74, 22);
            this.Question_ToolStripMenuItem.Text = "テスト(&T)";
            // 
            // Run_ToolStripMenuItem
            // 
            this.Run_ToolStripMenuItem.Name = "Run_ToolStripMenuItem";
            this.Run_ToolStripMenuItem.Size = new System.Drawing.Size(177, 22);
            this.Run_ToolStripMenuItem.Text = "開始(&S)";
            this.Run_ToolStripMenuItem.Click += new System.EventHandler(this.Run_ToolStripMenuItem_Click);
            // 
            // Quit_ToolStripMenuItem
            // 
            this.Quit_ToolStripMenuItem.Enabled = false;
            this.Quit_ToolStripMenuItem.Name = "Quit_ToolStripMenuItem";
            this.Quit_ToolStripMenuItem.Size = new System.Drawing.Size(177, 22);
            this.Quit_ToolStripMenuItem.Text = "終了(&Q)";
            this.Quit_ToolStripMenuItem.Click += new System.EventHandler(this.Quit_ToolStripMenuItem_Click);
            // 
            // Find_ToolStripMenuItem1
            // 
            this.Find_ToolStripMenuItem1.Name = "Find_ToolStripMenuItem1";
            this.Find_ToolStripMenuItem1.Size = new System.Drawing.Size(177, 22);
            this.Find_ToolStripMenuItem1.Text = "問題の絞り込み(&F)";
            this.Find_ToolStripMenuItem1.Click += new System.EventHandler(this.Find_ToolStripMenuItem1_Click);
            // 
            // Help_HToolStripMenuItem
            // 
            this.Help_HToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.Version_ToolStripMenuItem});
            this.Help_HToolStripMenuItem.Name = "Help_HToolStripMenuItem";
            this.Help_HToolStripMenuItem.Size = new System.Drawing.Size(75, 22);
            this.Help_HToolStripMenuItem.Text = "ヘルプ(&H)";
            // 
            // Version_ToolStripMenuItem
            // 
            this.Version_ToolStripMenuItem.Name = "Version_ToolStripMenuItem";
            this.Version_ToolStripMenuItem.Size = new System.Drawing.Size(178, 22);
            this.Version_ToolStripMenuItem.Text = "バージョン情報(&A)";
            this.Version_ToolStripMenuItem.Click += new System.EventHandler(this.Version_ToolStripMenuItem_Click);
            // 
            // tabControl1
            // 
            this.tabControl1.Controls.Add(this.tabPage1);
            this.tabControl1.Controls.Add(this.tabPage2);
            this.tabControl1.Location = new System.Drawing.Point(12, 29);
            this.tabControl1.Name = "tabControl1";
            this.tabControl1.SelectedIndex = 0;
            this.tabControl1.Size = new System.Drawing.Size(587, 551);
            this.tabControl1.TabIndex = 15;
            // 
            // tabPage1
            // 
            this.tabPage1.AllowDrop = true;
            this.tabPage1.Controls.Add(this.checkBox_answerCheck);
            this.tabPage1.Controls.Add(this.button_hint);
            this.tabPage1.Controls.Add(this.button_next);
            this.tabPage1.Controls.Add(this.richTextBox_question);
            this.tabPage1.Controls.Add(this.textBox_progress);
            this.tabPage1.Controls.Add(this.label5);
            this.tabPage1.Controls.Add(this.textBox_author);
            this.tabPage1.Controls.Add(this.label4);
            this.tabPage1.Controls.Add(this.textBox_no);
            this.tabPage1.Controls.Add(this.label3);
            this.tabPage1.Controls.Add(this.textBox_title);
            this.tabPage1.Controls.Add(this.label1);
            this.tabPage1.Location = new System.Drawing.Point(4, 22);
            this.tabPage1.Name = "tabPage1";
            this.tabPage1.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage1.Size = new System.Drawing.Size(579, 525);
            this.tabPage1.TabIndex = 0;
            this.tabPage1.Text = "テスト";
            this.tabPage1.UseVisualStyleBackColor = true;
            this.tabPage1.DragDrop += new System.Windows.Forms.DragEventHandler(this.tabPage1_DragDrop);
            this.tabPage1.DragEnter += new System.Windows.Forms.DragEventHandler(this.tabPage1_DragEnter);
            // 
            // checkBox_answerCheck
            // 
            this.checkBox_answerCheck.AutoSize = true;
            this.checkBox_answerCheck.Checked = true;
            this.checkBox_answerCheck.CheckState = System.Windows.Forms.CheckState.Checked;
            this.checkBox_answerCheck.Enabled = false;
            this.checkBox_answerCheck.Location = new System.Drawing.Point(206, 338);
            this.checkBox_answerCheck.Name = "checkBox_answerCheck";
            this.checkBox_answerCheck.Size = new System.Drawing.Size(233, 16);
            this.checkBox_answerCheck.TabIndex = 29;
            this.checkBox_answerCheck.Text = "記述問題の場合は自分で正答チェックをする";
            this.checkBox_answerCheck.UseVisualStyleBackColor = true;
            // 
            // button_hint
            // 
            this.button_hint.Enabled = false;
            this.button_hint.Location = new System.Drawing.Point(10, 331);
            this.button_hint.Name = "button_hint";
            this.button_hint.Size = new System.Drawing.Size(84, 29);
            this.button_hint.TabIndex = 28;
            this.button_hint.Text = "ヒントの表示";
            this.button_hint.UseVisualStyleBackColor = true;
            this.button_hint.Click += new System.EventHandler(this.button_hint_Click);
            // 
            // button_next
            // 
            this.button_next.Enabled = false;
            this.button_next.Location = new System.Drawing.Point(100, 331);
            this.button_next.Name = "button_next";
            this.button_next.Size = new System.Drawing.Size(85, 29);
            this.button_next.TabIndex = 27;
            this.button_next.Text = "回答";
            this.button_next.UseVisualStyleBackColor = true;
            this.button_next.Click += new System.EventHandler(this.button_next_Click);
            // 
            // richTextBox_question
            // 
            this.richTextBox_question.Font = new System.Drawing.Font("ＭＳ ゴシック", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(128)));
            this.richTextBox_question.Location = new System.Drawing.Point(11, 72);
            this.richTextBox_question.Name = "richTextBox_question";
            this.richTextBox_question.ReadOnly = true;
            this.richTextBox_question.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedBoth;
            this.richTextBox_question.Size = new System.Drawing.Size(558, 251);
            this.richTextBox_question.TabIndex = 25;
            this.richTextBox_question.Text = "";
            this.richTextBox_question.LinkClicked += new System.Windows.Forms.LinkClickedEventHandler(this.richTextBox_question_LinkClicked);
            // 
            // textBox_progress
            // 
            this.textBox_progress.Location = new System.Drawing.Point(295, 44);
            this.textBox_progress.Name = "textBox_progress";
            this.textBox_progress.ReadOnly = true;
            this.textBox_progress.Size = new System.Drawing.Size(58, 19);
            this.textBox_progress.TabIndex = 24;
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Location = new System.Drawing.Point(215, 47);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(75, 12);
            this.label5.TabIndex = 23;
            this.label5.Text = "現在の問題数";
            // 
            // textBox_author
            // 
            this.textBox_author.Location = new System.Drawing.Point(55, 43);
            this.textBox_author.Name = "textBox_author";
            this.textBox_author.ReadOnly = true;
            this.textBox_author.Size = new System.Drawing.Size(132, 19);
            this.textBox_author.TabIndex = 22;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Location = new System.Drawing.Point(10, 47);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(29, 12);
            this.label4.TabIndex = 21;
            this.label4.Text = "著者";
            // 
            // textBox_no
            // 
            this.textBox_no.Location = new System.Drawing.Point(433, 43);
            this.textBox_no.Name = "textBox_no";
            this.textBox_no.ReadOnly = true;
            this.textBox_no.Size = new System.Drawing.Size(60, 19);
            this.textBox_no.TabIndex = 20;
            // 
            // label3
            // 
            this.label3.AutoSize = true;
            this.label3.Location = new System.Drawing.Point(376, 46);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(53, 12);
            this.label3.TabIndex = 19;
            this.label3.Text = "問題総数";
            // 
            // textBox_title
            // 
            this.textBox_title.Location = new System.Drawing.Point(55, 17);
            this.textBox_title.Name = "textBox_title";
            this.textBox_title.ReadOnly = true;
            this.textBox_title.Size = new System.Drawing.Size(438, 19);
            this.textBox_title.TabIndex = 16;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(9, 20);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(40, 12);
            this.label1.TabIndex = 15;
            this.label1.Text = "タイトル";
            // 
            // tabPage2
            // 
            this.tabPage2.Controls.Add(this.button1);
            this.tabPage2.Controls.Add(this.listView_qusItem);
            this.tabPage2.Location = new System.Drawing.Point(4, 22);
            this.tabPage2.Name = "tabPage2";
            this.tabPage2.Padding = new System.Windows.Forms.Padding(3);
            this.tabPage2.Size = new System.Drawing.Size(579, 525);
            this.tabPage2.TabIndex = 1;
            this.tabPage2.Text = "問題リスト";
            this.tabPage2.UseVisualStyleBackColor = true;
            // 
            // button1
            // 
            this.button1.Location = new System.Drawing.Point(15, 438);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(83, 28);
            this.button1.TabIndex = 1;
            this.button1.Text = "削除";
            this.button1.UseVisualStyleBackColor = true;
            this.button1.Click += new System.EventHandler(this.button1_Click);
            // 
            // listView_qusItem
            // 
            this.listView_qusItem.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeader4,
            this.columnHeader1,
            this.columnHeader2,
            this.columnHeader3,
            this.columnHeader6,
            this.columnHeader7});
            this.listView_qusItem.FullRowSelect = true;
            this.listView_qusItem.Location = new System.Drawing.Point(6, 20);
            this.listView_qusItem.Name = "listView_qusItem";
            this.listView_qusItem.Size = new System.Drawing.Size(567, 412);
            this.listView_qusItem.TabIndex = 0;
            this.listView_qusItem.UseCompatibleStateImageBehavior = false;
            this.listView_qusItem.View = System.Windows.Forms.View.Details;
            this.listView_qusItem.ColumnClick += new System.Windows.Forms.ColumnClickEventHandler(this.listView_qusItem_ColumnClick);
            this.listView_qusItem.SelectedIndexChanged += new System.EventHandler(this.listView_qusItem_SelectedIndexChanged);
            this.listView_qusItem.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listView_qusItem_MouseDoubleClick);
            // 
            // columnHeader4
            // 
            this.columnHeader4.Text = "結果";
            this.columnHeader4.Width = 40;
            // 
            // columnHeader1
            // 
            this.columnHeader1.Text = "種別";
            this.columnHeader1.Width = 55;
            // 
            // columnHeader2
            // 
            this.columnHeader2.Text = "ID";
            this.columnHeader2.Width = 100;
            // 
            // columnHeader3
            // 
            this.columnHeader3.Text = "日付";
            this.columnHeader3.Width = 75;
            // 
            // columnHeader6
            // 
            this.columnHeader6.Text = "著者";
            this.columnHeader6.Width = 50;
            // 
            // columnHeader7
            // 
            this.columnHeader7.Text = "タグ";
            this.columnHeader7.Width = 190;
            // 
            // FormMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(606, 583);
            this.Controls.Add(this.tabControl1);
            this.Controls.Add(this.menuStrip1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MainMenuStrip = this.menuStrip1;
            this.MaximizeBox = false;
            this.Name = "FormMain";
            this.Text = TOOL_NAME;
            this.FormClosed += new System.Windows.Forms.FormClosedEventHandler(this.FormMain_FormClosed);
            this.Load += new System.EventHandler(this.FormMain_Load);
            this.menuStrip1.ResumeLayout(false);
            this.menuStrip1.PerformLayout();
            this.tabControl1.ResumeLayout(false);
            this.tabPage1.ResumeLayout(false);
            this.tabPage1.PerformLayout();
            this.tabPage2.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.MenuStrip menuStrip1;
        private System.Windows.Forms.ToolStripMenuItem File_FToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Read_Question_RToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Export_Question_ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Question_ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Run_ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Quit_ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Help_HToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Version_ToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem Export_Result_ToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem Find_ToolStripMenuItem1;
        private System.Windows.Forms.ToolStripMenuItem quitXToolStripMenuItem;
        private System.Windows.Forms.TabControl tabControl1;
        private System.Windows.Forms.TabPage tabPage1;
        private System.Windows.Forms.Button button_hint;
        private System.Windows.Forms.Button button_next;
        private System.Windows.Forms.RichTextBox richTextBox_question;
        private System.Windows.Forms.TextBox textBox_progress;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox textBox_author;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.TextBox textBox_no;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.TextBox textBox_title;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.TabPage tabPage2;
        private System.Windows.Forms.Button button1;
        private System.Windows.Forms.ListView listView_qusItem;
        private System.Windows.Forms.ColumnHeader columnHeader1;
        private System.Windows.Forms.ColumnHeader columnHeader2;
        private System.Windows.Forms.ColumnHeader columnHeader3;
        private System.Windows.Forms.ColumnHeader columnHeader6;
        private System.Windows.Forms.ColumnHeader columnHeader7;
        private System.Windows.Forms.ColumnHeader columnHeader4;
        private System.Windows.Forms.CheckBox checkBox_answerCheck;
    }
}
