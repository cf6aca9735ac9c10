/*
 * A Windows Forms quiz runner: it loads an XML question file into questionControl (qusCon), lists
 * its questions in listView_qusItem, and runs a test through testControl (testCon), which is
 * handed this form on each readQuestion call. Three sequences must stay aligned by position: list
 * view rows, qusItemList entries, and qusCon's questions, where row index i is question number i +
 * 1. Delete, filter and sort each change all three together. The public setters setFindData and
 * setTestResult hold values that Find_ToolStripMenuItem1_Click and button_next_Click read once the
 * FormFind and FormCheck dialogs close.
 */
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using System.Diagnostics;
using System.Xml;
using System.Xml.XPath;
using System.Windows.Forms;
using System.Text.RegularExpressions;  // 正規表現
using System.Reflection;


namespace tester
{
    /// <summary>
    /// メインフォームクラス
    /// </summary>
    public partial class FormMain : Form
    {
        /// <summary>
        /// プログラム上のツール名
        /// </summary>
        public const string TOOL_NAME = "テスタ";

        /// <summary>
        /// 戻り値関連
        /// </summary>
        public const int
            RETURN_OK = 0,    ///< OK
            RETURN_NG = -1;    ///< NG

        /// <summary>
        /// 答えを入力するパートの最大の数
        /// </summary>
        private const uint MAX_ANSWER_BOX_COUNT = 2;

        /// <summary>
        /// 答えを入力するパートのボックス間隔
        /// </summary>
        private const int INTERVAL_ANSWER_BOX = 80;

        /// <summary>
        /// 答えを入力するパートの位置Y
        /// </summary>
        private const int BOX_Y = 380;

        /// <summary>
        /// 答えを入力するパートのラベルの位置Y
        /// </summary>
        private const int BOX_LABEL_Y = 365;

        /// <summary>
        /// 解説が表示されるパートの位置Y
        /// </summary>
        private const int BOX_ANSWER = 400;

        /// <summary>
        /// 問題の制御
        /// </summary>
        private questionControl qusCon = new questionControl();

        /// <summary>
        /// テストの制御
        /// </summary>
        private testControl testCon = new testControl();

        /// <summary>
        /// 問題情報リスト
        /// </summary>
        private List<questionItem> qusItemList = new List<questionItem>();

        /// <summary>
        /// 最後にアクセスしたフォルダ
        /// </summary>
        private string lastAccessFilePath = Environment.GetFolderPath(Environment.SpecialFolder.Personal);

        /// <summary>
        /// 絞込み条件(成績)
        /// </summary>
        private List<string> resultList = new List<string>();

        /// <summary>
        /// 絞込み条件(種別)
        /// </summary>
        private List<string> kindList = new List<string>();

        /// <summary>
        /// 絞込み条件(ID)
        /// </summary>
        private List<string> idList = new List<string>();

        /// <summary>
        /// 絞込み条件(著者)
        /// </summary>
        private List<string> authorList = new List<string>();

        /// <summary>
        /// 絞込み条件(タグ)
        /// </summary>
        private List<string> tagList = new List<string>();

        /// <summary>
        /// テストを行ったデータ
        /// </summary>
        private string testResultData = "";

        /// <summary>
        /// 答えを入力するテキストボックス
        /// </summary>
        private TextBox[] textBox_answer;

        /// <summary>
        /// 答えを入力するパートのラベル
        /// </summary>
        private Label[] label_answerCaption;

        /// <summary>
        /// 答えを選択するコンボボックス
        /// </summary>
        private ComboBox[] comboBox_answer;

        /// <summary>
        /// 解答を表示するラベル
        /// </summary>
        private Label[] label_rightAnswer;

        /// <summary>
        /// 絞込み条件が設定されたか
        /// </summary>
        private bool findSet;

        /// <summary>
        /// リストビューのソート
        /// </summary>
        private ListViewItemComparer listViewItemSorter;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public FormMain()
        {
            // InitializeComponent must run first because every following line uses
            // designer-created menu items. MAX_ANSWER_BOX_COUNT (2) sizes the answer arrays, so a
            // question can show at most two answer parts.
            InitializeComponent();

            // Error output goes to error.txt in the user's Personal folder. It is set here, before
            // any handler can call writeErrLog, and FormMain_FormClosed finishes it.
            errorUtility.setErrOutFilePath(Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\error.txt");
            errorUtility.USER_ERR_FLG = false;
            // The test menu and question export stay off until fileOpen passes all three checks on
            // a file.
            this.Question_ToolStripMenuItem.Enabled = false;
            this.Export_Question_ToolStripMenuItem.Enabled = false;

            // The four arrays run in parallel: slot i holds the controls of answer part i. A null
            // entry means that part is not shown, which button_next_Click and destroyControls
            // test.
            textBox_answer = new TextBox[MAX_ANSWER_BOX_COUNT];
            label_answerCaption = new Label[MAX_ANSWER_BOX_COUNT];
            comboBox_answer = new ComboBox[MAX_ANSWER_BOX_COUNT];
            label_rightAnswer = new Label[MAX_ANSWER_BOX_COUNT];

            // Every slot starts null, meaning no answer control exists yet.
            for (int i = 0; i < MAX_ANSWER_BOX_COUNT; i++)
            {
                textBox_answer[i] = null;
                label_answerCaption[i] = null;
                comboBox_answer[i] = null;
                label_rightAnswer[i] = null;
            }
        }

        /// <summary>
        /// [終了]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void quitXToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Close raises FormClosed, so the error log is finished in FormMain_FormClosed.
            Close();
        }

        /// <summary>
        /// フォームが閉じられたときのイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void FormMain_FormClosed(object sender, FormClosedEventArgs e)
        {
            // Runs on close, after every handler that could write to the log has had its chance.
            errorUtility.finishErrOutFile();
            GC.Collect();
        }

        /// <summary>
        /// [問題の読込]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Read_Question_ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // The dialog opens in the last used folder and shows only .xml files. Cancel leaves
            // every field and control as it was.
            OpenFileDialog of = new OpenFileDialog();
            string fileFullPath = "";

            of.InitialDirectory = lastAccessFilePath;
            of.Filter = "XMLファイル(*.xml)|*.xml";
            if (of.ShowDialog() == DialogResult.OK)
            {
                fileFullPath = of.FileName;

                // lastAccessFilePath is shared by the read, question export and result export
                // dialogs, so each one starts in the folder chosen most recently.
                lastAccessFilePath = Path.GetDirectoryName(fileFullPath);

                of.Dispose();
                fileOpen(fileFullPath);
            }
        }

        /// <summary>
        /// ファイルをオープンイベントハンドラ
        /// </summary>
        /// <param name="fileFullPath">オープンするファイルのフルパス</param>
        private void fileOpen(string fileFullPath)
        {
            // Runs three stages in order (openQuestion, schemaVerify, optionalVerify), and each
            // one runs only if the one before returned RETURN_OK. On any failure the error text is
            // shown in a FormExplanation window and logged, and the list and menus are not
            // touched.
            string errorDescription = "";

            // openQuestion fills errorDescription through ref. It is read only on the failure
            // branch at the bottom.
            switch (qusCon.openQuestion(fileFullPath, ref errorDescription))
            {
                case RETURN_OK:
                    // スキーマ検証
                    string errInfo = "";
                    // schemaVerify and optionalVerify share errInfo, so the message shown is from
                    // whichever stage failed.
                    switch (qusCon.schemaVerify(ref errInfo))
                    {
                        case RETURN_OK:
                            // オプショナル項目の検証
                            switch (qusCon.optionalVerify(ref errInfo))
                            {
                                // オプショナル項目OK
                                case RETURN_OK:
                                    // Only a file that passed all checks enables the test menu and
                                    // question export.
                                    this.Question_ToolStripMenuItem.Enabled = true;
                                    this.Export_Question_ToolStripMenuItem.Enabled = true;

                                    // The list is rebuilt from qusCon, so qusItemList index i
                                    // lines up with question i + 1. removeQuestion and
                                    // listView_qusItem_MouseDoubleClick rely on that.
                                    qusItemList.Clear();
                                    qusCon.getQuestionInformation(ref qusItemList);
                                    questionListViewUpdate(qusItemList);

                                    // textBox_no shows the total question count, and the title box
                                    // shows only the file name, not the folder.
                                    textBox_no.Text = qusItemList.Count.ToString();
                                    textBox_title.Text = Path.GetFileName(fileFullPath);

                                    // The file decides whether the self-check box for descriptive
                                    // questions starts checked.
                                    checkBox_answerCheck.Checked = qusCon.getDescriptionAnswerChecked();
                                    break;
                                // オプショナル項目NG
                                default:
                                    FormExplanation formOP = new FormExplanation("XMLファイルの構文が異常です。\r\n" + errInfo, "XML構文検証エラー");
                                    formOP.ShowDialog(this);
                                    // GetCurrentMethod().Name tags the log entry with this
                                    // method's name, "fileOpen".
                                    errorUtility.writeErrLog(errInfo, System.Reflection.MethodBase.GetCurrentMethod().Name);
                                    break;
                            }
                            break;
                        // スキーマ検証NG
                        default:
                            FormExplanation formCommon = new FormExplanation("XMLスキーマ検証に失敗しました。XMLファイルが異常です。\r\n" + errInfo, "XMLスキーマ検証エラー");
                            formCommon.ShowDialog(this);
                            errorUtility.writeErrLog(errInfo, System.Reflection.MethodBase.GetCurrentMethod().Name);
                            break;
                    }
                    break;
                // ファイルオープン失敗
                default:
                    FormExplanation form = new FormExplanation(errorDescription, "XMLファイルオープン失敗");
                    form.ShowDialog(this);

                    errorUtility.writeErrLog(errorDescription, System.Reflection.MethodBase.GetCurrentMethod().Name);
                    break;
            }
        }

        /// <summary>
        /// [開始]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Run_ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Enters test mode. Starting, filtering, deleting, reading a file and exporting
            // results are switched off so that qusItemList and qusCon stay fixed during the run;
            // quitting, hints and answering are switched on.
            this.Run_ToolStripMenuItem.Enabled = false;
            this.Find_ToolStripMenuItem1.Enabled = false;
            this.Quit_ToolStripMenuItem.Enabled = true;

            this.button_hint.Enabled = true;
            this.button_next.Enabled = true;
            this.button1.Enabled = false;
            this.Read_Question_RToolStripMenuItem.Enabled = false;
            this.Export_Result_ToolStripMenuItem1.Enabled = false;

            // Clears every result from the previous run and redraws the list, then brings the test
            // tab forward.
            resultAllClear();
            tabControl1.SelectTab(this.tabPage1);

            // qusCon is reset before the first readQuestion call. From then on, getQuestionCount
            // gives the 1-based number of the current question.
            qusCon.initializeQuestion();

            // With no question to read (all deleted or filtered out) the test ends at once.
            if (RETURN_NG == testCon.readQuestion(qusCon, this))
            {
                // With nothing to ask, this goes straight back to the idle state through the quit
                // handler.
                Quit_ToolStripMenuItem_Click(sender, e);
            }

            // textBox_progress shows the current question number, and textBox_no shows the total
            // left after any deletes or filtering.
            textBox_author.Text = testCon.getAuthor(qusCon);
            textBox_progress.Text = qusCon.getQuestionCount().ToString();
            textBox_no.Text = qusItemList.Count.ToString();

            // An empty string means the question has no hint, and the hint button is enabled only
            // when one exists. button_next_Click repeats this for each later question.
            string hintStr = testCon.getHint(qusCon);
            if ("" == hintStr)
            {
                this.button_hint.Enabled = false;
            }
            else
            {
                this.button_hint.Enabled = true;
            }
        }

        /// <summary>
        /// テキストボックス作成
        /// </summary>
        /// <param name="caption">キャプション文字列</param>
        /// <param name="length">文字数</param>
        /// <param name="id">オブジェクトの指定(0 or 1)</param>	
        /// <returns>0:成功,-1:失敗</returns>
        public int createTextBox(string caption, int length, int id)
        {
            // Adds a text box and its caption to the test tab for answer slot id. An id outside 0
            // and 1 returns RETURN_NG and creates nothing. SuspendLayout and ResumeLayout surround
            // the adds so layout runs once.
            int ret = RETURN_NG;

            if (id >= 0 && id < MAX_ANSWER_BOX_COUNT)
            {
                this.SuspendLayout();

                textBox_answer[id] = new TextBox();
                textBox_answer[id].Name = "textBox_answer" + id.ToString();
                textBox_answer[id].Size = new System.Drawing.Size(500, 40);
                // Slots are 80 pixels apart. For example, id 0 puts the box at y 380 with its
                // label at y 365, and id 1 puts the box at y 460 with its label at y 445.
                textBox_answer[id].Location = new System.Drawing.Point(12, BOX_Y + id * INTERVAL_ANSWER_BOX);
                // MaxLength enforces the same limit the caption shows. For example, caption "A"
                // with length 20 gives the label "A(制限字数：20)".
                textBox_answer[id].MaxLength = length;

                label_answerCaption[id] = new Label();
                label_answerCaption[id].Text = caption + "(制限字数：" + length.ToString() + ")";
                label_answerCaption[id].Location = new System.Drawing.Point(12, BOX_LABEL_Y + id * INTERVAL_ANSWER_BOX);
                label_answerCaption[id].AutoSize = true;

                tabPage1.Controls.Add(textBox_answer[id]);
                tabPage1.Controls.Add(label_answerCaption[id]);

                this.ResumeLayout(false);
                ret = RETURN_OK;
            }
            return ret;
        }

        /// <summary>
        /// コンボボックス作成
        /// </summary>
        /// <param name="list">リストの内容</param>
        /// <param name="id">オブジェクトの指定[0 or 1]</param>
        /// <returns>0:成功,-1:失敗</returns>
        public int createComboBox(List<string> list, int id)
        {
            // Builds a selection box in answer slot id at the same positions createTextBox uses.
            // An out-of-range id returns RETURN_NG.
            int ret = RETURN_NG;

            if (id >= 0 && id < MAX_ANSWER_BOX_COUNT)
            {
                this.SuspendLayout();
                comboBox_answer[id] = new ComboBox();
                comboBox_answer[id].Name = "comboBox_answer" + id.ToString();
                comboBox_answer[id].Size = new System.Drawing.Size(150, 40);
                comboBox_answer[id].Location = new System.Drawing.Point(12, BOX_Y + id * INTERVAL_ANSWER_BOX);
                // DropDownList stops free typing, so the Text read in button_next_Click is one of
                // the listed items, or empty when nothing was picked.
                comboBox_answer[id].DropDownStyle = ComboBoxStyle.DropDownList;

                foreach (string item in list)
                {
                    comboBox_answer[id].Items.Add(item);
                }

                // The caption here is fixed; unlike createTextBox, no length limit is shown.
                label_answerCaption[id] = new Label();
                label_answerCaption[id].Text = "選択肢";
                label_answerCaption[id].Location = new System.Drawing.Point(12, BOX_LABEL_Y + id * INTERVAL_ANSWER_BOX);
                label_answerCaption[id].AutoSize = true;

                tabPage1.Controls.Add(comboBox_answer[id]);
                tabPage1.Controls.Add(label_answerCaption[id]);

                this.ResumeLayout(false);
                ret = RETURN_OK;
            }
            return ret;
        }

        /// <summary>
        /// 問題の設定
        /// </summary>
        /// <param name="question">問題文</param>
        /// <returns>0:成功</returns>
        public int setQuestion(string question)
        {
            // Always returns RETURN_OK; it only replaces the text of the read-only question box.
            int ret = RETURN_OK;
            this.richTextBox_question.Text = question;
            return ret;
        }

        /// <summary>
        /// [問題の出力]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Export_Question_ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Asks for a target file, starting in the last used folder, and hands the path to
            // qusCon.exportQuestion. Its return value is not checked.
            SaveFileDialog sf = new SaveFileDialog();
            string fileFullPath = "";

            sf.InitialDirectory = lastAccessFilePath;
            sf.Filter = "XMLファイル(*.xml)|*.xml";
            if (sf.ShowDialog() == DialogResult.OK)
            {
                fileFullPath = sf.FileName;

                lastAccessFilePath = Path.GetDirectoryName(fileFullPath);

                sf.Dispose();
                qusCon.exportQuestion(fileFullPath);
            }
        }

        /// <summary>
        /// テキストリンククリックイベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void richTextBox_question_LinkClicked(object sender, LinkClickedEventArgs e)
        {
            Uri uri;
            string linkText = e.LinkText;
            if (!Uri.TryCreate(linkText, UriKind.Absolute, out uri)
                && linkText.StartsWith("www.", StringComparison.OrdinalIgnoreCase))
            {
                Uri.TryCreate(Uri.UriSchemeHttp + Uri.SchemeDelimiter + linkText, UriKind.Absolute, out uri);
            }

            // If both parses fail, uri stays null and the click does nothing. Schemes other than
            // http, https and mailto, such as file, are ignored.
            if (null != uri
                && (uri.Scheme == Uri.UriSchemeHttp
                    || uri.Scheme == Uri.UriSchemeHttps
                    || uri.Scheme == Uri.UriSchemeMailto))
            {
                Process.Start(uri.AbsoluteUri);
            }
        }

        /// <summary>
        /// [終了]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Quit_ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            // Returns to the idle state, undoing what Run_ToolStripMenuItem_Click switched. The
            // question, author and progress boxes are cleared and the answer controls destroyed,
            // but the results shown in the list are kept. Result export is not enabled here.
            this.Find_ToolStripMenuItem1.Enabled = true;
            this.Run_ToolStripMenuItem.Enabled = true;
            this.Quit_ToolStripMenuItem.Enabled = false;

            this.button_hint.Enabled = false;
            this.button_next.Enabled = false;
            this.button1.Enabled = true;
            this.Read_Question_RToolStripMenuItem.Enabled = true;

            this.richTextBox_question.Text = "";
            this.textBox_author.Text = "";
            this.textBox_progress.Text = "";

            destroyControls();
        }

        /// <summary>
        /// [ヒント]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void button_hint_Click(object sender, EventArgs e)
        {
            // The hint is fetched again for the current question, and the window opens only if the
            // hint is not empty.
            string hintStr = "";
            hintStr = testCon.getHint(qusCon);

            if ("" != hintStr)
            {
                FormExplanation form = new FormExplanation(hintStr, "ヒント");
                form.ShowDialog();
            }
        }

        /// <summary>
        /// [回答]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void button_next_Click(object sender, EventArgs e)
        {
            // Scores the current question, shows the correct answers, records the result, reports
            // it, and then advances to the next question or ends the test.
            int totalScore = 0;
            string input = "";
            // For each slot, the answer comes from the text box if there is one, otherwise from
            // the selection box. A slot with neither is marked "NODATA_NOOBJECT" and skipped.
            for (int i = 0; i < MAX_ANSWER_BOX_COUNT; i++)
            {
                input = "";

                if (null != textBox_answer[i])
                {
                    input = textBox_answer[i].Text;
                }
                else if (null != comboBox_answer[i])
                {
                    input = comboBox_answer[i].Text;
                }
                else
                {
                    input = "NODATA_NOOBJECT";
                }

                if (input != "NODATA_NOOBJECT")
                {
                    // Each slot's score from answerAlignment is added to the total. The total is
                    // compared with 85 and 45 below and shown as a percentage.
                    totalScore += testCon.answerAlignment(i, input);

                    string rightAnswer = "";
                    testCon.getRightAnswer(i, ref rightAnswer);

                    this.SuspendLayout();
                    label_rightAnswer[i] = new Label();
                    label_rightAnswer[i].Text = "解答：" + rightAnswer;
                    label_rightAnswer[i].ForeColor = System.Drawing.Color.Red;
                    // The red correct-answer label goes 20 pixels below the input box. For
                    // example, slot 1 puts it at y 480, below the box at y 460.
                    label_rightAnswer[i].Location = new System.Drawing.Point(12, BOX_ANSWER + i * INTERVAL_ANSWER_BOX);
                    label_rightAnswer[i].AutoSize = true;

                    tabPage1.Controls.Add(label_rightAnswer[i]);

                    this.ResumeLayout(false);
                }
            }

            // Grading works two ways. For a descriptive question with the self-check box on,
            // FormCheck offers ○, △ and ×, defaulting to ○, and the chosen mark arrives through
            // setTestResult. Otherwise a total of 85 or more gives ○, 45 to 84 gives △, and less
            // gives ×; for example, 50 + 40 = 90 gives ○, and 30 gives ×.
            string result = "";
            result = "×";
            bool descriptionAnswerInd = false;
            if ((testCon.getQuestionType(qusCon) == testControl.QUESTION_TYPE_DESCRIPTION) && (checkBox_answerCheck.Checked))
            {
                List<string> selectList = new List<string>();
                selectList.Add("○");
                selectList.Add("△");
                selectList.Add("×");

                FormCheck form = new FormCheck(selectList, "○");
                form.ShowDialog(this);

                result = testResultData;
                totalScore = 0; // 後にリストに反映されるように設定
                descriptionAnswerInd = true;

               
            }
            else if (totalScore >= 85)
            {
                result = "○";
            }
            else if (totalScore >= 45)
            {
                result = "△";
            }
            
 
            // getQuestionCount is the 1-based number of the current question, so the third
            // question writes to qusItemList[2]. That row is redrawn so the mark shows in the list
            // at once.
            uint questionCount = qusCon.getQuestionCount();
            qusItemList[(int)questionCount - 1].result = result;
            questionListViewPointUpdate((int)questionCount - 1, qusItemList[(int)questionCount - 1]);

            // An empty explanation means there is none to offer.
            string explanStr = testCon.getExplanation(qusCon);

            if ("" != explanStr)
            {
                string scoreStr = "";
                // A score of 0 or 100 shows only the mark; any other score adds the percentage.
                // For example, 70 gives "結果：△  正答割合70パーセントです。", followed by the question whether
                // to show the explanation.
                switch(totalScore)
                {
                    case 0:
                    case 100:
                        scoreStr = "結果：" + result + "\r\n解説を表示しますか？";
                        break;
                    default:
                        scoreStr = "結果：" + result + "  正答割合" + totalScore + "パーセントです。\r\n解説を表示しますか？";
                        break;
                }

                DialogResult ret = MessageBox.Show(scoreStr, "結果", MessageBoxButtons.YesNo);

                if(DialogResult.Yes == ret)
                {
                    FormExplanation form = new FormExplanation(explanStr, "解説");
                    form.ShowDialog();
                }
            }
            else if (!descriptionAnswerInd)
            {
                // With no explanation, only machine-graded answers get a result box. A self-graded
                // answer shows nothing more, because the user has just picked the mark.
                string scoreStr = "";
                switch (totalScore)
                {
                    case 0:
                    case 100:
                        scoreStr = "結果：" + result;
                        break;
                    default:
                        scoreStr = "結果：" + result + "  正答割合" + totalScore + "パーセントです。";
                        break;
                }

                DialogResult ret = MessageBox.Show(scoreStr, "結果", MessageBoxButtons.OK);
            }

            // All answer and correct-answer controls are removed so every slot is null before
            // readQuestion sets up the next question.
            destroyControls();

            richTextBox_question.Focus();
            richTextBox_question.SelectionStart = 1;
            richTextBox_question.ScrollToCaret();

            // RETURN_NG means no question is left. In that case the test ends, the form goes idle,
            // and result export is enabled; this is the only place that enables it.
            switch (testCon.readQuestion(qusCon, this))
            {
                case RETURN_NG:
                    MessageBox.Show("問題はすべて終了しました。", "テストの終了");

                    Quit_ToolStripMenuItem_Click(new object(), new EventArgs());

                    this.Export_Result_ToolStripMenuItem1.Enabled = true;
                    break;
                default:
                    // Otherwise the author, progress and hint button are refreshed for the new
                    // question, as in Run_ToolStripMenuItem_Click.
                    textBox_author.Text = testCon.getAuthor(qusCon);
                    textBox_progress.Text = qusCon.getQuestionCount().ToString();

                    string hintStr = testCon.getHint(qusCon);
                    if ("" == hintStr)
                    {
                        this.button_hint.Enabled = false;
                    }
                    else
                    {
                        this.button_hint.Enabled = true;
                    }
                    break;
            }
        }

        /// <summary>
        /// 答えを取得・解答を表示するコントロールを破棄する
        /// </summary>
        private void destroyControls()
        {
            // For each slot, every control that exists is removed from the test tab, disposed and
            // set to null. Called again with all slots null, it does nothing.
            for (int i = 0; i < MAX_ANSWER_BOX_COUNT; i++)
            {
                if (null != textBox_answer[i])
                {
                    tabPage1.Controls.Remove(textBox_answer[i]);
                    textBox_answer[i].Dispose();
                    textBox_answer[i] = null;
                }

                if (null != label_answerCaption[i])
                {
                    tabPage1.Controls.Remove(label_answerCaption[i]);
                    label_answerCaption[i].Dispose();
                    label_answerCaption[i] = null;
                }

                if (null != comboBox_answer[i])
                {
                    tabPage1.Controls.Remove(comboBox_answer[i]);
                    comboBox_answer[i].Dispose();
                    comboBox_answer[i] = null;
                }

                if (null != label_rightAnswer[i])
                {
                    tabPage1.Controls.Remove(label_rightAnswer[i]);
                    label_rightAnswer[i].Dispose();
                    label_rightAnswer[i] = null;
                }
            }
        }

        /// <summary>
        /// listViewを最新情報に更新する
        /// </summary>
        /// <param name="qiList">問題情報リスト</param>
        private void questionListViewUpdate(List<questionItem> qiList)
        {
            // Clears the list view and rebuilds it from qiList. Because the result is the first
            // column, each row's Text property holds its result.
            listView_qusItem.Items.Clear();
            string[] row;
            foreach (questionItem qi in qiList)
            {
                // Column order is result, kind, id, date, author, tag. The date column (3) is
                // used by index in FormMain_Load.
                row = new string[] { qi.result, qi.kind, qi.id, qi.date,qi.author,qi.tag };
                listView_qusItem.Items.Add(new ListViewItem(row));
            }
            return;
        }

        /// <summary>
        /// 全ての結果クリア
        /// </summary>
        private void resultAllClear()
        {
            // Empties every stored result, then redraws the whole list so the view matches.
            for (int i = 0; i < qusItemList.Count; i++)
            {
                qusItemList[i].result = "";
            }
            questionListViewUpdate(qusItemList);
            return;
        }

        /// <summary>
        /// listViewを最新情報に更新する
        /// </summary>
        /// <param name="count">更新する列(0オリジン)</param>
        /// <param name="qi">問題情報</param>
        private void questionListViewPointUpdate(int count, questionItem qi)
        {
            // Replaces one row by removing it and inserting a new item at the same index. count
            // must be a valid row index, or Remove throws.
            listView_qusItem.Items[count].Remove();
            string[] row;

            row = new string[] { qi.result, qi.kind, qi.id, qi.date, qi.author, qi.tag };


            listView_qusItem.Items.Insert(count, new ListViewItem(row));

            return;
        }

        /// <summary>
        /// [削除]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void button1_Click(object sender, EventArgs e)
        {
            // Goes from the last selected entry to the first, so each removal only shifts entries
            // at higher positions, which have already been handled.
            if (listView_qusItem.SelectedItems.Count > 0)
            {
                for (int i =listView_qusItem.SelectedItems.Count-1 ; i >=0; i--)
                {
                    removeQuestion(listView_qusItem.SelectedItems[i].Index);

                }
            }
        }

        /// <summary>
        /// 問題を削除する
        /// </summary>
        /// <param name="index">指定行(0～)</param>
        private void removeQuestion(int index)
        {
            // Removes the same question from all three aligned sequences. qusCon numbers questions
            // from 1, so row 0 is question 1.
            listView_qusItem.Items[index].Remove();
            qusItemList.RemoveAt(index);
            qusCon.removeQuestion(index + 1);
        }

        /// <summary>
        /// [テスト結果出力]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Export_Result_ToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            // Appends a block of results to a text file chosen by the user, starting in the last
            // used folder.
            SaveFileDialog sf = new SaveFileDialog();
            string fileFullPath = "";

            sf.InitialDirectory = lastAccessFilePath;
            sf.Filter = "TEXTファイル(*.txt)|*.txt";
            if (sf.ShowDialog() == DialogResult.OK)
            {
                fileFullPath = sf.FileName;

                lastAccessFilePath = Path.GetDirectoryName(fileFullPath);

                sf.Dispose();
                
                StreamWriter writer = null;

                try
                {
                    // The append flag is true, so each export adds a new block instead of
                    // overwriting the file. The file is written in Shift_JIS.
                    writer = new StreamWriter(fileFullPath, true, Encoding.GetEncoding("shift_jis"));

                    // Each block starts with a dashed line that holds the current date and time.
                    writer.Write("\r\n---------------" + DateTime.Now.ToString() + "---------------\r\n");

                    // Writes one line per question, in list order: result, kind, id, date, author
                    // and tag, joined with commas.
                    foreach (questionItem qi in qusItemList)
                    {
                        writer.Write(qi.result + "," + qi.kind + "," + qi.id + "," + qi.date + "," + qi.author + "," + qi.tag + "\r\n");
                    }

                    writer.Write("\r\n");

                    writer.Close();
                }
                catch (Exception ex)
                {
                    // Close() で例外が発生した場合でも、ストリームを終了させる必要がある
                    if (null != writer)
                    {
                        // Closes the writer if it was created, so the file is not left open, then
                        // reports the path and the exception message.
                        writer.Close();
                    }
                    MessageBox.Show(fileFullPath + "への出力に失敗しました。\r\n" + ex.Message, "テスト結果の出力");
                }
            }
        }

        /// <summary>
        /// [listView_qusItem_MouseDoubleClick]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void listView_qusItem_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            // Shows the first selected question's text, hint, answer and explanation in one
            // window, separated by dashed headings. Row index i is passed as question number i +
            // 1.
            if (listView_qusItem.SelectedItems.Count > 0)
            {
                int index = listView_qusItem.SelectedItems[0].Index;

                string qustionStr = testCon.getCurrentQuestion(qusCon, index + 1);
                string hintStr = testCon.getDesignateHint(qusCon, index + 1);
                string answerStr = testCon.getDesignateAnswer(qusCon, index + 1);
                string explanationStr = testCon.getDesignateExplanation(qusCon, index + 1);

                qustionStr = qustionStr + "\r\n\r\n\r\n\r\n------------------------------------\r\nヒント\r\n------------------------------------\r\n" + hintStr
                    + "\r\n\r\n\r\n\r\n------------------------------------\r\n答え\r\n------------------------------------\r\n" + answerStr
                    + "\r\n\r\n\r\n\r\n------------------------------------\r\n解説\r\n------------------------------------\r\n" + explanationStr + "\r\n\r\n";

                FormExplanation form_exp = new FormExplanation(qustionStr, "問題");
                form_exp.ShowDialog();
            }

        }

        /// <summary>
        /// [version]イベントハンドラ
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Version_ToolStripMenuItem_Click(object sender, EventArgs e)
        {
            AboutBox1 form = new AboutBox1();
            form.ShowDialog();
        }

        /// <summary>
        /// [問題絞込]イベントハンドラ絞込みフォームへのリンク
        /// </summary>
        /// <param name="sender">イベントの発生源</param>
        /// <param name="e">イベントの引数</param>
        private void Find_ToolStripMenuItem1_Click(object sender, EventArgs e)
        {
            // Shows the filter dialog over the list tab. findSet is reset before the dialog opens,
            // and only a setFindData call during the dialog sets it, so cancelling leaves the list
            // unchanged.
            tabControl1.SelectTab(this.tabPage2);
            FormFind form = new FormFind();
            findSet = false;
            form.ShowDialog(this);

            if (true == findSet)
            {
                // Walks the questions from last to first, so removeQuestion(i) shifts only entries
                // already checked. After a removal, continue skips the remaining conditions for
                // that gone entry.
                for (int i = (qusItemList.Count - 1); i >= 0; i--)
                {
                    // 取得した設定値から削除対象を判定、削除

                    string pattern = "";

                    // 成績
                    if (resultList.Count > 0)
                    {
                        // The entries of each non-empty condition list are joined with "|" into
                        // one regular expression, and a question whose field has no match anywhere
                        // is removed. For example, results {"○","△"} give "○|△", which removes
                        // questions marked × or not yet answered. Matching is on substrings, so id
                        // "A1" also keeps "A10".
                        pattern = "";
                        foreach (string str in resultList)
                        {
                            if ("" != pattern)
                            {
                                pattern = pattern + "|";
                            }
                            pattern = pattern + str;
                        }

                        Regex regex = new Regex(pattern);
                        if (false == regex.IsMatch(qusItemList[i].result))
                        {
                            removeQuestion(i);
                            continue;
                        }
                    }

                    // 種別
                    if (kindList.Count > 0)
                    {
                        pattern = "";
                        foreach (string str in kindList)
                        {
                            if ("" != pattern)
                            {
                                pattern = pattern + "|";
                            }
                            pattern = pattern + str;
                        }

                        Regex regex = new Regex(pattern);
                        if (false == regex.IsMatch(qusItemList[i].kind))
                        {
                            removeQuestion(i);
                            continue;
                        }
                    }

                    // ID
                    if (idList.Count > 0)
                    {
                        pattern = "";
                        foreach (string str in idList)
                        {
                            if ("" != pattern)
                            {
                                pattern = pattern + "|";
                            }
                            pattern = pattern + str;
                        }

                        Regex regex = new Regex(pattern);
                        if (false == regex.IsMatch(qusItemList[i].id))
                        {
                            removeQuestion(i);
                            continue;
                        }
                    }

                    // 著者
                    if (authorList.Count > 0)
                    {
                        pattern = "";
                        foreach (string str in authorList)
                        {
                            if ("" != pattern)
                            {
                                pattern = pattern + "|";
                            }
                            pattern = pattern + str;
                        }

                        Regex regex = new Regex(pattern);
                        if (false == regex.IsMatch(qusItemList[i].author))
                        {
                            removeQuestion(i);
                            continue;
                        }
                    }

                    // タグ
                    if (tagList.Count > 0)
                    {
                        pattern = "";
                        foreach (string str in tagList)
                        {
                            if ("" != pattern)
                            {
                                pattern = pattern + "|";
                            }
                            pattern = pattern + str;
                        }

                        Regex regex = new Regex(pattern);
                        if (false == regex.IsMatch(qusItemList[i].tag))
                        {
                            removeQuestion(i);
                            continue;
                        }
                    }
                }
            }
        }

        /// <summary>
        /// 成績等のデータをセットする
        /// </summary>
        /// <param name="result">成績</param>
        /// <param name="kind">種別</param>
        /// <param name="id">id</param>
        /// <param name="author">著者</param>
        /// <param name="tag">タグ</param>
        public void setFindData(List<string> result, List<string> kind, List<string> id,List<string>author, List<string> tag)
        {

            // After clearing the old lists, the fields take the caller's lists themselves, not
            // copies. Setting findSet tells Find_ToolStripMenuItem1_Click to apply the filter once
            // the dialog closes.
            resultList.Clear();
            kindList.Clear();
            idList.Clear();
            authorList.Clear();
            tagList.Clear();

            resultList = result;
            kindList = kind;
            idList = id;
            authorList = author;
            tagList = tag;
            findSet = true;

            return;
        }

        /// <summary>
        /// テストを行ったデータをセットする
        /// </summary>
        /// <param name="data">テストを行ったデータ</param>
        public void setTestResult(string data)
        {
            // button_next_Click reads this value as the self-graded mark once FormCheck closes.
            testResultData = data;
            return;
        }

        private void tabPage1_DragEnter(object sender, DragEventArgs e)
        {
            // Only file drops show the copy cursor; any other data is refused.
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
                e.Effect = DragDropEffects.Copy;
            else
                e.Effect = DragDropEffects.None;
            return;
        }

        private void tabPage1_DragDrop(object sender, DragEventArgs e)
        {
            // A drop loads a file only while reading is enabled, so never during a test. Only the
            // first dropped file is used; it must exist, and its extension must equal ".xml"
            // exactly, so "Q.XML" is ignored. Unlike the menu, a drop does not change
            // lastAccessFilePath.
            string[] fileList = (string[])e.Data.GetData(DataFormats.FileDrop, false);


            if (true == Read_Question_RToolStripMenuItem.Enabled)
            {
                // 拡張子がxmlのタイミングで読込みを行う。

                if (false == File.Exists(fileList[0]) || (Path.GetExtension(fileList[0]) != ".xml"))
                {
                    return;
                }

                fileOpen(fileList[0]);
            }
            else
            {
                return;
            }

            return;
        }

        private void FormMain_Load(object sender, EventArgs e)
        {
            // Sets up the sorter with one mode per list column, in the column order from
            // questionListViewUpdate.
            listViewItemSorter = new ListViewItemComparer();
            ListViewItemComparer.ComparerMode[] columnModes = new ListViewItemComparer.ComparerMode[6];
            // Only the date column (index 3) compares as dates; the other five keep the enum's
            // default value.
            columnModes[3] = ListViewItemComparer.ComparerMode.DateTime;
            listViewItemSorter.ColumnModes = columnModes;
        }

        private void listView_qusItem_SelectedIndexChanged(object sender, EventArgs e)
        {
            return;
        }


        private void listView_qusItem_ColumnClick(object sender, ColumnClickEventArgs e)
        {
            // Sorts the list by the clicked column, then rebuilds qusCon's XML so its info
            // elements follow the new row order. qusItemList is rebuilt from the result, which
            // keeps rows, list entries and question numbers aligned.
            listViewItemSorter.Column = e.Column;


            // Each row is mapped to its position before sorting. The row object is the key, so
            // rows with equal field values still map to their own positions.
            Dictionary<ListViewItem, int> dic = new Dictionary<ListViewItem, int>();
            dic.Clear();

            // Each row maps to its position before sorting. The row itself is the key, so rows
            // with the same or no ID keep their own positions.
            for (int i = 0; i < listView_qusItem.Items.Count; i++)
            {
                // ソート前の位置取得
                dic[listView_qusItem.Items[i]] = i;

            }


            // The info elements are cloned before any are removed, so they can be appended again
            // in a new order.
            List<XmlNode> cloneNodeList = new List<XmlNode>();
            qusCon.getCloneInfoElements(ref cloneNodeList);
            // Assigning ListViewItemSorter makes the list view sort its items at once.
            listView_qusItem.ListViewItemSorter = listViewItemSorter;
            XmlDocument xmlDoc = qusCon.getXMLinstance();
            // "//info" finds info elements anywhere in the document, but each is removed from the
            // root element, so every info element must be a direct child of the root.
            XmlNodeList nodes = xmlDoc.SelectNodes("//info");
            foreach (XmlNode delNode in nodes)
            {
                xmlDoc.DocumentElement.RemoveChild(delNode);
            }



            // Each sorted row looks up its old position, and the clone at that position is
            // appended. For example, if the row that was third now comes first, cloneNodeList[2]
            // is appended first. This relies on the clone list following the pre-sort row order.
            for (int i = 0; i < listView_qusItem.Items.Count; i++)
            {
                // ソート後の同じ行の位置取得
                int indexBeforeSort = 0;
                // A row missing from the map means the view and the data no longer match; that
                // node is skipped and the user is told to restart.
                if (false == dic.TryGetValue(listView_qusItem.Items[i], out indexBeforeSort))
                {
                    MessageBox.Show("ソートで予期せぬ異常が発生。データが不完全になっています。ツールを一旦終了させてください。");
                }
                else
                {
                    xmlDoc.DocumentElement.AppendChild(cloneNodeList[indexBeforeSort]);
                }

            }

            // qusItemList is rebuilt from the reordered XML. Afterwards the sorter is detached, so
            // a later Insert in questionListViewPointUpdate stays at its index instead of being
            // sorted again.
            qusItemList.Clear();
            qusCon.getQuestionInformation(ref qusItemList);
            // Each rebuilt entry takes its result from the first column of the row at the same
            // position in the sorted view.
            for (int i = 0; i < qusItemList.Count; i++)
                qusItemList[i].result = listView_qusItem.Items[i].Text;

            // 解除防止
            listView_qusItem.ListViewItemSorter = null;

            return;
        }



    }
}
