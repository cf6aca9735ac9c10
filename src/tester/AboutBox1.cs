/*
 * Builds the version dialog's text from the running assembly's metadata when it is constructed;
 * the OK button only closes the form.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

namespace tester
{
    /// <summary>
    /// バージョン情報フォーム
    /// </summary>
    public partial class AboutBox1 : Form
    {
        /// <summary>
        /// コンストラクタ。製品名とバージョンはアセンブリから取得する
        /// </summary>
        public AboutBox1()
        {
            InitializeComponent();

            Assembly asm = Assembly.GetExecutingAssembly();
            // GetCustomAttribute returns null when the assembly carries no product attribute, and
            // the next step then falls back to the assembly's simple name.
            AssemblyProductAttribute product = (AssemblyProductAttribute)Attribute.GetCustomAttribute(asm, typeof(AssemblyProductAttribute));

            this.labelProductName.Text = (null != product) ? product.Product : asm.GetName().Name;
            this.labelVersion.Text = "バージョン " + asm.GetName().Version.ToString();
            // The caption is built from the label text, so it shows whichever name was chosen
            // above.
            this.Text = this.labelProductName.Text + " のバージョン情報";
        }

        /// <summary>
        /// [OK]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void okButton_Click(object sender, EventArgs e)
        {
            Close();
        }
    }
}
