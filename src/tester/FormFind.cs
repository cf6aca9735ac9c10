/*
 * Gathers filter conditions from the dialog: the captions of the checked mark boxes, plus four
 * text fields split at commas. On OK it hands these five lists to the owning FormMain through
 * setFindData and closes. Cancel closes without passing anything.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace tester
{
    /// <summary>
    /// 問題の絞り込みフォーム
    /// </summary>
    public partial class FormFind : Form
    {
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public FormFind()
        {
            InitializeComponent();
        }

        /// <summary>
        /// [OK]イベントハンドラ。絞込み条件をオーナー(FormMain)へ渡す
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void button_ok_Click(object sender, EventArgs e)
        {
            List<string> result = new List<string>();
            // The array order fixes the list order, and each checked box adds its caption text
            // rather than a flag.
            foreach (CheckBox check in new CheckBox[] { checkBox_right, checkBox_harf, checkBox_zero })
            {
                if (check.Checked)
                {
                    result.Add(check.Text);
                }
            }

            // The form must be shown with a FormMain as its owner for OK to deliver the
            // conditions.
            FormMain fm = Owner as FormMain;
            fm.setFindData(result, splitList(textBox_kind.Text), splitList(textBox_id.Text), splitList(textBox_author.Text), splitList(textBox_tag.Text));
            Close();
        }

        /// <summary>
        /// [キャンセル]イベントハンドラ。絞込み条件は渡さない
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void button_cancel_Click(object sender, EventArgs e)
        {
            Close();
        }

        /// <summary>
        /// カンマ区切りの入力をリストにする(空の項目は除く)
        /// </summary>
        /// <param name="text">入力文字列</param>
        /// <returns>条件のリスト</returns>
        private List<string> splitList(string text)
        {
            List<string> list = new List<string>();
            foreach (string str in text.Split(','))
            {
                // Each entry is trimmed and blank ones are dropped, so " a, ,b" gives a and b, and
                // a field holding only spaces gives an empty list.
                if ("" != str.Trim())
                {
                    list.Add(str.Trim());
                }
            }
            return list;
        }
    }
}
