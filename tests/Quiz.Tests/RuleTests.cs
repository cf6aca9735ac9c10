/*
 * Tests the rules beneath the user jobs by calling questionControl, testControl and
 * ListViewItemComparer directly on small XML documents built in code. The helpers compose answer,
 * box, info and questions elements as strings, Write saves one to the instance's temp folder, Open
 * loads it and expects RETURN_OK, and Read wraps a box string in a single auto-scored question and
 * reads it into a testControl against a hidden FormMain. Only the thresholds test goes through the
 * Ui driver, so it can read the result marks from the list.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using tester;
using Xunit;

namespace Quiz.Tests
{
    /// <summary>The rules the jobs rest on: scoring, right answers, question cursor, removal, sorting, file checks.</summary>
    public class RuleTests : IDisposable
    {
        readonly string dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "quiz-" + Guid.NewGuid())).FullName;
        /// <summary>
        /// Passed to readQuestion as its form and disposed with the test.
        /// </summary>
        readonly FormMain view = new FormMain();

        public void Dispose() { view.Dispose(); Directory.Delete(dir, true); }

        /// <summary>
        /// An optional regex becomes the element text; without one the answer element is empty.
        /// </summary>
        static string Ans(int percent, string text, string regex = "") { return "<answer percent=\"" + percent + "\" text=\"" + text + "\">" + regex + "</answer>"; }
        /// <summary>
        /// A description box carries length, which the optional check requires of text boxes.
        /// </summary>
        static string Text(params string[] answers) { return "<box questionType=\"description\" caption=\"c\" length=\"10\">" + string.Concat(answers) + "</box>"; }
        /// <summary>
        /// A choice box carries val, which the optional check requires of choice boxes.
        /// </summary>
        static string Choice(string val, params string[] answers) { return "<box questionType=\"choice\" val=\"" + val + "\">" + string.Concat(answers) + "</box>"; }
        static string Info(string id, params string[] boxes)
        {
            return "<info id=\"" + id + "\"><question><sentence>" + id + "</sentence></question><answers><answerBoxes>" + string.Concat(boxes) + "</answerBoxes></answers></info>";
        }
        /// <summary>
        /// auto makes text boxes scored by pattern rather than by a self-check form.
        /// </summary>
        static string Doc(params string[] infos) { return "<questions><descriptionAnswerCheck>auto</descriptionAnswerCheck>" + string.Concat(infos) + "</questions>"; }

        string Write(string xml) { string f = Path.Combine(dir, Guid.NewGuid() + ".xml"); File.WriteAllText(f, xml); return f; }

        questionControl Open(string xml)
        {
            var q = new questionControl();
            string err = "";
            // openQuestion reports failures through the ref error string and its return code.
            Assert.Equal(questionControl.RETURN_OK, q.openQuestion(Write(xml), ref err));
            return q;
        }

        testControl Read(string box)
        {
            var test = new testControl();
            Assert.Equal(testControl.RETURN_OK, test.readQuestion(Open(Doc(Info("q", box))), view));
            return test;
        }

        [Fact]
        public void Thresholds_CircleFrom85_TriangleFrom45_ElseCross()
        {
            // Each percent becomes its own question, whose one answer a is worth that percent.
            int[] percents = { 85, 84, 45, 44 };
            string file = Write(Doc(percents.Select(p => Info("p" + p, Choice("a,b", Ans(p, "a")))).ToArray()));
            using (var ui = new Ui())
            {
                ui.Load(file);
                ui.Menu("Run_ToolStripMenuItem");
                foreach (int p in percents)
                {
                    ui.Get<ComboBox>("comboBox_answer0").Text = "a";
                    ui.Click("button_next");
                }
                // 85 gives ○, 84 and 45 give △, and 44 gives ×, so both thresholds are inclusive.
                Assert.Equal(new[] { "○", "△", "△", "×" }, ui.Column(0));
            }
        }

        [Fact]
        public void RegexScoring_ElementTextIsThePattern_ElseTheTextAttribute_MatchesAddUp()
        {
            // The first answer has no element text, so its pattern is its text a.c; the second
            // uses ^東京$ and the third 都.
            testControl test = Read(Text(Ans(30, "a.c"), Ans(50, "東京", "^東京$"), Ans(20, "都", "都")));
            Assert.Equal(30, test.answerAlignment(0, "abc"));      // "a.c" from text: '.' is a metacharacter
            // aXc都 matches a.c for 30 and 都 for 20, so the two add up to 50.
            Assert.Equal(50, test.answerAlignment(0, "aXc都"));
            Assert.Equal(50, test.answerAlignment(0, "東京"));
            Assert.Equal(20, test.answerAlignment(0, "東京都"));   // "^東京$" is anchored, "都" is not
            Assert.Equal(0, test.answerAlignment(0, "大阪"));
            // Slot 1 does not exist in a one-box question, so it returns RETURN_NG.
            Assert.Equal(testControl.RETURN_NG, test.answerAlignment(1, "abc"));
        }

        [Fact]
        public void RegexScoring_EachSlotScoresOnlyItsOwnBox()
        {
            testControl test = Read(Text(Ans(50, "a")) + Choice("b,c", Ans(50, "b")));
            Assert.Equal(50, test.answerAlignment(0, "a"));
            // c misses box 1's pattern b, and box 0's a is not counted for slot 1.
            Assert.Equal(0, test.answerAlignment(1, "c"));
            Assert.Equal(50, test.answerAlignment(1, "b"));
        }

        [Fact]
        public void RightAnswer_PartialsShareALineUntil100_AtMostThreeLines()
        {
            testControl test = Read(Text(Ans(50, "A"), Ans(50, "B"), Ans(100, "C"), Ans(100, "D"), Ans(100, "E")));
            string right = "x";
            Assert.Equal(testControl.RETURN_OK, test.getRightAnswer(0, ref right));
            // A and B at 50 each share a line until they reach 100, then C and D take a line each,
            // and E is dropped once three lines are filled.
            Assert.Equal("AB\r\nC\r\nD\r\n", right);
            // An index out of range returns RETURN_NG and empties the ref string.
            Assert.Equal(testControl.RETURN_NG, test.getRightAnswer(1, ref right));
            Assert.Equal("", right);
        }

        [Fact]
        public void QuestionCount_CountsFetchedQuestions_AndRestarts()
        {
            questionControl q = Open(Doc(Info("a", Text(Ans(100, "x"))), Info("b", Text(Ans(100, "x"))), Info("c", Text(Ans(100, "x")))));
            // The count is 1 before any question has been fetched.
            Assert.Equal(1u, q.getQuestionCount());
            var ids = new List<string>();
            for (int i = 0; i < 3; i++) ids.Add(((System.Xml.XmlElement)q.getNextQuestion()).GetAttribute("id"));
            Assert.Equal(new[] { "a", "b", "c" }, ids);
            Assert.Equal(3u, q.getQuestionCount());
            // Past the end, getNextQuestion returns null and the count stays at 3.
            Assert.Null(q.getNextQuestion());
            Assert.Equal(3u, q.getQuestionCount());
            // initializeQuestion resets the cursor, so the count is back to 1.
            q.initializeQuestion();
            Assert.Equal(1u, q.getQuestionCount());
        }

        [Fact]
        public void RemoveQuestion_IsOneBased_OutOfRangeDoesNothing()
        {
            questionControl q = Open(Doc(Info("a", Text(Ans(100, "x"))), Info("b", Text(Ans(100, "x"))), Info("c", Text(Ans(100, "x")))));
            // 0 and 4 fall outside the three questions and change nothing; 2 removes b.
            q.removeQuestion(0);
            q.removeQuestion(4);
            q.removeQuestion(2);
            var items = new List<questionItem>();
            q.getQuestionInformation(ref items);
            Assert.Equal(new[] { "a", "c" }, items.Select(i => i.id));
            // getIndexQuestion is one-based too, so index 2 is now c.
            Assert.Equal("c", ((System.Xml.XmlElement)q.getIndexQuestion(2)).GetAttribute("id"));

            // info elements nested in a group are still counted and can be removed.
            q = Open("<questions><group>" + Info("a", Text(Ans(100, "x"))) + Info("b", Text(Ans(100, "x"))) + "</group></questions>");
            q.removeQuestion(1);
            Assert.Equal("b", ((System.Xml.XmlElement)q.getIndexQuestion(1)).GetAttribute("id"));
            Assert.Null(q.getIndexQuestion(2));
        }

        [Fact]
        public void Comparer_ColumnModes_SameColumnFlipsOrder_NoneIsEqual()
        {
            var small = new ListViewItem(new[] { "a", "9", "2023-9-1" });
            var large = new ListViewItem(new[] { "b", "10", "2023-10-1" });
            var c = new ListViewItemComparer();
            // With no column modes set, column 0 compares as text, and a comes before b.
            Assert.True(c.Compare(large, small) > 0);
            c.ColumnModes = new[] { ListViewItemComparer.ComparerMode.String, ListViewItemComparer.ComparerMode.Integer, ListViewItemComparer.ComparerMode.DateTime };
            c.Column = 1;
            // In Integer mode, 10 is greater than 9.
            Assert.True(c.Compare(large, small) > 0);     // as text "10" < "9"
            c.Column = 2;
            // The order starts out ascending.
            Assert.Equal(SortOrder.Ascending, c.Order);
            Assert.True(c.Compare(large, small) > 0);     // as text "2023-10-1" < "2023-9-1"
            // Setting the same column again flips the order to descending.
            c.Column = 2;
            Assert.Equal(SortOrder.Descending, c.Order);
            Assert.True(c.Compare(large, small) < 0);
            // Moving to another column keeps the current order and does not reset it.
            c.Column = 0;
            Assert.Equal(SortOrder.Descending, c.Order);
            // With the order set to None, every pair compares as equal.
            c.Order = SortOrder.None;
            Assert.Equal(0, c.Compare(large, small));
        }

        /// <summary>
        /// Two documents pass: quiz.xml, and a minimal one with answers placed before question,
        /// extra sentence attributes and an empty explanation; the failing ones are a bad schema, a
        /// missing answers element, a non-numeric length, an answer without text and a wrong root.
        /// </summary>
        [Theory]
        [InlineData("quiz.xml", 0)]
        [InlineData("<questions><info><answers><answerBoxes><box><answer percent=\"1\" text=\"t\"/></box></answerBoxes></answers><question><sentence link=\"l\" a=\"a\">s</sentence></question><explanation><sentence/></explanation></info></questions>", 0)]
        [InlineData("bad_schema.xml", -1)]
        [InlineData("<questions><info><question><sentence>s</sentence></question></info></questions>", -1)]
        [InlineData("<questions><info><question><sentence>s</sentence></question><answers><answerBoxes><box length=\"x\"><answer percent=\"1\" text=\"t\"/></box></answerBoxes></answers></info></questions>", -1)]
        [InlineData("<questions><info><question><sentence>s</sentence></question><answers><answerBoxes><box><answer percent=\"1\"/></box></answerBoxes></answers></info></questions>", -1)]
        [InlineData("<quiz/>", -1)]
        public void Schema_AcceptsWhatIsRead_RejectsTheRest(string file, int expected)
        {
            var q = new questionControl();
            string err = "";
            // Names ending in .xml are data files; any other string is XML written to the temp
            // folder first.
            q.openQuestion(file.EndsWith(".xml") ? Ui.Data(file) : Write(file), ref err);
            Assert.Equal(expected, q.schemaVerify(ref err));
            // err stays empty exactly when the document passes.
            Assert.Equal(expected == 0, err == "");
        }

        [Fact]
        public void OptionalCheck_TextBoxNeedsLength_ChoiceNeedsVal()
        {
            var q = new questionControl();
            string err = "";
            q.openQuestion(Ui.Data("bad_optional.xml"), ref err);
            Assert.Equal(questionControl.RETURN_NG, q.optionalVerify(ref err));
            // Each message line ends in \r, because the CRLF text is split on \n.
            Assert.Equal(2, err.Split('\n').Count(l => l.EndsWith("属性が設定されていません。\r")));

            err = "";
            // A box with neither questionType nor length fails on the missing length.
            Assert.Equal(questionControl.RETURN_NG, Open(Doc(Info("a", "<box><answer percent=\"1\" text=\"t\"/></box>"))).optionalVerify(ref err));
            Assert.Contains("length属性", err);
            // err is not cleared before this call; only the return value is checked.
            Assert.Equal(questionControl.RETURN_OK, Open(File.ReadAllText(Ui.Data("quiz.xml"))).optionalVerify(ref err));
        }

        [Fact]
        public void Open_MalformedOrMissingFile_Fails()
        {
            var q = new questionControl();
            string err = "";
            Assert.Equal(questionControl.RETURN_NG, q.openQuestion(Write("<questions><info></questions>"), ref err));
            Assert.Contains("発生行:1", err);
            // A missing file also returns RETURN_NG, but leaves err empty.
            Assert.Equal(questionControl.RETURN_NG, q.openQuestion(Path.Combine(dir, "none.xml"), ref err));
            Assert.Equal("", err);
            // After a failed open, schemaVerify fails as well.
            Assert.Equal(questionControl.RETURN_NG, q.schemaVerify(ref err));
        }
    }
}
