/*
 * Keeps one process-wide log writer. setErrOutFilePath opens a UTF-8 file for appending.
 * writeErrLog writes a line of time, method name and message separated by tabs, and can also show
 * a message box. finishErrOutFile closes the file.
 */
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace tester
{
    /// <summary>
    /// エラーログ出力クラス
    /// </summary>
    static class errorUtility
    {
        /// <summary>
        /// trueのとき、ログに書いたエラーを利用者にも表示する
        /// </summary>
        public static bool USER_ERR_FLG = false;

        /// <summary>
        /// エラーログの出力先
        /// </summary>
        private static StreamWriter errWriter = null;

        /// <summary>
        /// エラーログの出力先を設定し、追記で開く
        /// </summary>
        /// <param name="filePath">出力ファイルのフルパス</param>
        public static void setErrOutFilePath(string filePath)
        {
            // Any log already open is closed first, so a repeated call switches files instead of
            // leaving a writer open.
            finishErrOutFile();
            errWriter = new StreamWriter(filePath, true, Encoding.UTF8);
            // With AutoFlush on, each line reaches the file as soon as it is written.
            errWriter.AutoFlush = true;
        }

        /// <summary>
        /// エラーログを1行出力する
        /// </summary>
        /// <param name="message">内容</param>
        /// <param name="methodName">発生したメソッド名</param>
        public static void writeErrLog(string message, string methodName)
        {
            if (null != errWriter)
            {
                errWriter.WriteLine(DateTime.Now.ToString() + "\t" + methodName + "\t" + message);
            }
            // Before a path is set nothing is written, but the message box still appears when
            // USER_ERR_FLG is true.
            if (USER_ERR_FLG)
            {
                MessageBox.Show(message, methodName);
            }
        }

        /// <summary>
        /// エラーログの出力を終了し、ファイルを閉じる
        /// </summary>
        public static void finishErrOutFile()
        {
            if (null != errWriter)
            {
                errWriter.Close();
                errWriter = null;
            }
        }
    }
}
