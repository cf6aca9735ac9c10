/*
 * Runs whole user jobs on a shown FormMain through the Ui driver: loading quiz files by menu,
 * rejecting bad files, running and scoring a test, filtering, deleting, sorting, viewing one
 * question, and exporting questions and results. Each test gets a fresh Ui and its own temp
 * folder, and Dispose removes both. Dialogs that a menu or button opens take the queued Ui.Answer
 * actions in the order they appear, and any dialog left without an action is closed, so each queue
 * must match the dialogs its step opens. Assertions read list view columns, named controls and the
 * dialog texts captured in Ui.Seen.
 */
using System;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using tester;
using Xunit;

namespace Quiz.Tests
{
    /// <summary>One test per job, each from a shown FormMain.</summary>
    public class JobTests : IDisposable
    {
        readonly Ui ui = new Ui();
        /// <summary>
        /// Each test instance gets its own folder under the temp path, so exported files from
        /// different tests never collide.
        /// </summary>
        readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "quiz-" + Guid.NewGuid())).FullName;

        /// <summary>
        /// Closing the form before deleting the folder matters, because the recursive delete
        /// removes every file a test wrote there.
        /// </summary>
        public void Dispose() { ui.Dispose(); Directory.Delete(dir, true); }

        /// <summary>
        /// The error log is shared by every run and only grows, so the bad-file test reads only the
        /// bytes appended after it starts.
        /// </summary>
        static readonly string log = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\error.txt";

        [Fact]
        public void LoadByMenu_ListsQuestionsAndCounts()
        {
            ui.Load(Ui.Data("quiz.xml"));
            // Column 2 holds the question id and column 3 its date, both listed in file order.
            Assert.Equal(new[] { "q001", "q002", "q003", "q004" }, ui.Column(2));
            Assert.Equal(new[] { "2024-03-01", "2023-12-24", "2024-01-15", "2022-07-07" }, ui.Column(3));
            // textBox_no shows the number of questions, and textBox_title shows the file name
            // without its folder.
            Assert.Equal("4", ui.Get<TextBox>("textBox_no").Text);
            Assert.Equal("quiz.xml", ui.Get<TextBox>("textBox_title").Text);
            // quiz.xml has no descriptionAnswerCheck set to auto, so the answer-check box is
            // checked; the Auto copy loaded in the run tests leaves it clear.
            Assert.True(ui.Get<CheckBox>("checkBox_answerCheck").Checked);
        }

        [Fact]
        public void BadFiles_ShowTheirDialogAndAreLogged()
        {
            // Records the log length first, so that later reads see only this test's entries.
            long before = File.Exists(log) ? new FileInfo(log).Length : 0;
            ui.Load(Ui.Data("bad_schema.xml"));
            ui.Load(Ui.Data("bad_optional.xml"));
            // Neither rejected file leaves any rows in the list.
            Assert.Empty(ui.Column(2));
            ui.Dispose();   // FormMain_FormClosed closes the log

            // Each Seen entry is the dialog title, a bar, then its label texts, so StartsWith
            // matches the title and the first line together.
            string schema = ui.Seen.Single(t => t.StartsWith("XMLスキーマ検証エラー|XMLスキーマ検証に失敗しました。"));
            Assert.Contains("'multi'", schema);
            string optional = ui.Seen.Single(t => t.StartsWith("XML構文検証エラー|XMLファイルの構文が異常です。"));
            Assert.Contains("length属性が設定されていません", optional);
            Assert.Contains("val属性が設定されていません", optional);

            // The bytes are skipped before decoding, so the offset counts bytes, not characters.
            string added = Encoding.UTF8.GetString(File.ReadAllBytes(log).Skip((int)before).ToArray());
            Assert.Contains("\tvalidationCallBack\t", added);
            Assert.Contains("\toptionalVerify\t", added);
            // One fileOpen line is logged for each of the two bad files.
            Assert.Equal(2, added.Split('\n').Count(l => l.Contains("\tfileOpen\t")));
        }

        [Fact]
        public void RunTest_ScoresTextAndChoiceBoxes()
        {
            // The Auto copy scores text answers by their patterns, so no self-check form appears
            // during this run.
            ui.Load(Ui.Auto);
            Assert.False(ui.Get<CheckBox>("checkBox_answerCheck").Checked);
            ui.Menu("Run_ToolStripMenuItem");
            Assert.Equal("山田", ui.Get<TextBox>("textBox_author").Text);

            // The hint dialog takes a single OK; Seen's last entry is its title and text.
            ui.Answer(Ui.Press("OK")).Click("button_hint");
            Assert.Equal("ヒント|東の京です。\n", ui.Seen.Last());

            ui.Get<TextBox>("textBox_answer0").Text = "東京都";
            // A right answer opens two dialogs in a row: Yes to the first brings up the
            // explanation, and OK closes it.
            ui.Answer(Ui.Press("Yes"), Ui.Press("OK")).Click("button_next");
            Assert.Equal("解説|日本の首都は東京です。\n", ui.Seen.Last());
            Assert.False(ui.Get<Button>("button_hint").Enabled);   // q002 has no hint

            ui.Get<ComboBox>("comboBox_answer0").Text = "3";
            // No to the same prompt skips the explanation for q002.
            ui.Answer(Ui.Press("No")).Click("button_next");

            string[] shown = null;
            ui.Get<TextBox>("textBox_answer0").Text = "千曲川";
            ui.Get<ComboBox>("comboBox_answer1").Text = "北海道";
            // The action reads the right-answer labels while the dialog is still open, then closes
            // it itself.
            ui.Answer(d => { shown = ui.RightAnswers(); d.Close(); }).Click("button_next");
            Assert.Equal(new[] { "解答：信濃川", "解答：長野県と新潟県" }, shown);

            ui.Get<TextBox>("textBox_answer0").Text = "林檎";
            // The last question opens two dialogs, and the second one is the end-of-test notice.
            ui.Answer(Ui.Press("OK"), Ui.Press("OK")).Click("button_next");
            Assert.Equal("テストの終了|", ui.Seen.Last());
            // Marks follow the answers given: the exact capital, a wrong sum, one of two right
            // parts, and an accepted spelling of apple.
            Assert.Equal(new[] { "○", "×", "△", "○" }, ui.Column(0));
        }

        [Fact]
        public void DescriptiveQuestion_SelfCheckThroughFormCheck()
        {
            ui.Load(Ui.Data("quiz.xml"));
            ui.Menu("Run_ToolStripMenuItem");
            ui.Get<TextBox>("textBox_answer0").Text = "東京";
            // quiz.xml is not auto, so the text answer goes to a check form where comboBox_result
            // is set by hand before the follow-up prompt gets No.
            ui.Answer(Ui.Set("comboBox_result", "△"), Ui.Press("No")).Click("button_next");
            // Seen[Count - 2] is used because the last entry is the prompt that follows the check
            // form.
            Assert.StartsWith("正答結果の確認|記述問題の正答結果を登録してください", ui.Seen[ui.Seen.Count - 2]);
            Assert.Equal("△", ui.Column(0)[0]);
            Assert.Equal("2", ui.Get<TextBox>("textBox_progress").Text);
        }

        [Fact]
        public void RunWithEveryQuestionDeleted_EndsAtOnce()
        {
            ui.Load(Ui.Data("quiz.xml"));
            ui.ListTab();
            foreach (ListViewItem item in ui.Get<ListView>("listView_qusItem").Items) item.Selected = true;
            // button1 deletes every selected row, which here is all four.
            ui.Click("button1");
            ui.Menu("Run_ToolStripMenuItem");
            // With no questions left, Next is disabled as soon as the run starts.
            Assert.False(ui.Get<Button>("button_next").Enabled);
            // The extra click must not add a result row.
            ui.Click("button_next");
            Assert.Empty(ui.Column(0));
        }

        [Fact]
        public void Filter_KeepsMatchingRowsAndCancelKeepsAll()
        {
            ui.Load(Ui.Data("quiz.xml"));
            // Pressing the cancel button in place of OK leaves all four rows.
            ui.Answer(Ui.Set("textBox_kind", "数学", "キャンセル")).Menu("Find_ToolStripMenuItem1");
            Assert.Equal(4, ui.Column(2).Length);
            // A comma-separated kind list keeps rows matching either kind.
            ui.Answer(Ui.Set("textBox_kind", "地理,英語")).Menu("Find_ToolStripMenuItem1");
            Assert.Equal(new[] { "q001", "q003", "q004" }, ui.Column(2));
            // Only q003 remains: q002 is also by 鈴木, but the earlier kind filter had already
            // dropped it.
            ui.Answer(Ui.Set("textBox_author", "鈴木")).Menu("Find_ToolStripMenuItem1");
            Assert.Equal(new[] { "q003" }, ui.Column(2));
        }

        [Fact]
        public void Delete_RemovesSelectedRowsFromListAndXml()
        {
            ui.Load(Ui.Data("quiz.xml"));
            ui.ListTab();
            var lv = ui.Get<ListView>("listView_qusItem");
            lv.Items[0].Selected = true;
            lv.Items[2].Selected = true;
            ui.Click("button1");
            // Rows 0 and 2, q001 and q003, are gone from the list.
            Assert.Equal(new[] { "q002", "q004" }, ui.Column(2));

            string file = Path.Combine(dir, "left.xml");
            ui.Save("Export_Question_ToolStripMenuItem", file);
            // The export shows that the deletion reached the XML document as well.
            Assert.Equal(new[] { "q002", "q004" }, Ids(file));
        }

        [Fact]
        public void SortByDate_ListAndXmlFollow()
        {
            ui.Load(Ui.Data("quiz.xml"));
            ui.ListTab();
            // Column 3 holds the date; the first click sorts it ascending and the second
            // descending.
            ui.Handler("listView_qusItem_ColumnClick", new ColumnClickEventArgs(3));
            Assert.Equal(new[] { "q004", "q002", "q003", "q001" }, ui.Column(2));
            ui.Handler("listView_qusItem_ColumnClick", new ColumnClickEventArgs(3));
            Assert.Equal(new[] { "q001", "q003", "q002", "q004" }, ui.Column(2));

            string file = Path.Combine(dir, "sorted.xml");
            ui.Save("Export_Question_ToolStripMenuItem", file);
            // The export keeps the sorted order, so the sort reorders the XML too.
            Assert.Equal(new[] { "q001", "q003", "q002", "q004" }, Ids(file));
        }

        [Fact]
        public void SortWithoutIdsOrADate_KeepsEveryQuestion()
        {
            string file = Path.Combine(dir, "noid.xml");
            // The regex strips every id attribute and q003's date, leaving one question with
            // neither.
            File.WriteAllText(file, System.Text.RegularExpressions.Regex.Replace(File.ReadAllText(Ui.Data("quiz.xml")), " id=\"q00.\"| date=\"2024-01-15\"", ""));
            ui.Load(file);
            ui.ListTab();
            ui.Handler("listView_qusItem_ColumnClick", new ColumnClickEventArgs(3));
            // The question with no date sorts first, and no question is lost.
            string[] dates = { "", "2022-07-07", "2023-12-24", "2024-03-01" };
            Assert.Equal(dates, ui.Column(3));
            file = Path.Combine(dir, "sorted.xml");
            ui.Save("Export_Question_ToolStripMenuItem", file);
            // Ids reads the date attribute here, because every id is gone.
            Assert.Equal(dates, Ids(file, "date"));
        }

        [Fact]
        public void DoubleClick_ShowsQuestionHintAnswerExplanation()
        {
            ui.Load(Ui.Data("quiz.xml"));
            ui.ListTab();
            ui.Get<ListView>("listView_qusItem").Items[1].Selected = true;
            // The handler is called with the list view as sender, acting on the selected row,
            // q002.
            ui.Handler("listView_qusItem_MouseDoubleClick", new MouseEventArgs(MouseButtons.Left, 2, 10, 10, 0));
            string text = ui.Seen.Last();
            Assert.StartsWith("問題|2 + 2 はいくつですか。\n", text);
            // q002 has no hint, so its hint section is empty below the rule line.
            Assert.Contains("ヒント\n------------------------------------\n\n", text);
            Assert.Contains("答え\n------------------------------------\n【答え】\n4\n", text);
            Assert.Contains("解説\n------------------------------------\n2 + 2 = 4 です。\n", text);
        }

        [Fact]
        public void ExportQuestions_WritesAFileThatLoadsAgain()
        {
            ui.Load(Ui.Data("quiz.xml"));
            string file = Path.Combine(dir, "out.xml");
            ui.Save("Export_Question_ToolStripMenuItem", file);
            ui.Load(file);
            // The title follows the newly loaded file name.
            Assert.Equal("out.xml", ui.Get<TextBox>("textBox_title").Text);
            Assert.Equal(new[] { "q001", "q002", "q003", "q004" }, ui.Column(2));
        }

        [Fact]
        public void ExportResults_AppendsShiftJisBlocksInListOrder()
        {
            ui.Load(Ui.Auto);
            ui.Menu("Run_ToolStripMenuItem");
            ui.Get<TextBox>("textBox_answer0").Text = "東京";
            ui.Answer(Ui.Press("No")).Click("button_next");
            ui.Get<ComboBox>("comboBox_answer0").Text = "4";
            ui.Answer(Ui.Press("No")).Click("button_next");
            ui.Get<TextBox>("textBox_answer0").Text = "信濃川";
            ui.Answer(Ui.Press("OK")).Click("button_next");
            ui.Get<TextBox>("textBox_answer0").Text = "りんご";
            ui.Answer(Ui.Press("OK"), Ui.Press("OK")).Click("button_next");
            ui.ListTab();
            ui.Handler("listView_qusItem_ColumnClick", new ColumnClickEventArgs(3));
            string file = Path.Combine(dir, "results.txt");
            ui.Save("Export_Result_ToolStripMenuItem1", file);
            ui.Answer(Ui.FileName(file), Ui.Press("OK")).Menu("Export_Result_ToolStripMenuItem1");   // OK to "overwrite?"; the code appends

            byte[] bytes = File.ReadAllBytes(file);
            // Checks that the test's own Shift_JIS encoder gives △ two bytes, so the decoding
            // below can find the marks.
            Assert.Equal(new byte[] { 0x81, 0xA2 }, Encoding.GetEncoding("shift_jis").GetBytes("△"));
            string text = Encoding.GetEncoding("shift_jis").GetString(bytes);
            // The block follows the list after the date sort; each line is mark, kind, id, date,
            // author and title, and a blank line ends it.
            string block = "○,英語,q004,2022-07-07,田中,単語\r\n○,数学,q002,2023-12-24,鈴木,計算\r\n△,地理,q003,2024-01-15,鈴木,川\r\n○,地理,q001,2024-03-01,山田,首都\r\n\r\n";
            // Splitting on the block yields one more part than its occurrences, so the subtraction
            // gives 2, one for each export.
            Assert.Equal(2, text.Split(new[] { block }, StringSplitOptions.None).Length - 1);
            // Each export begins with a line break and a dashed rule.
            Assert.StartsWith("\r\n---------------", text);
        }

        [Fact]
        public void Version_ShowsProductAndVersion()
        {
            ui.Menu("Version_ToolStripMenuItem");
            // The single dialog holds the title, a bar, then the version and product lines.
            Assert.Equal("tester のバージョン情報|バージョン 1.0.0.0\ntester", ui.Seen.Single());
        }

        /// <summary>
        /// Collects the attribute from every info element in document order; GetAttribute returns
        /// an empty string when the attribute is missing.
        /// </summary>
        static string[] Ids(string file, string attribute = "id")
        {
            var doc = new System.Xml.XmlDocument();
            doc.Load(file);
            return doc.SelectNodes("//info").Cast<System.Xml.XmlElement>().Select(e => e.GetAttribute(attribute)).ToArray();
        }
    }
}
