using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using tester;

[assembly: Xunit.CollectionBehavior(DisableTestParallelization = true)]

namespace Quiz.Tests
{
    /// <summary>
    /// Drives a shown FormMain through its menus, buttons and handlers. Modal dialogs are answered
    /// in turn by the queued answers (closed when none is left); each dialog's title and texts are kept in Seen.
    /// </summary>
    sealed class Ui : IDisposable
    {
        public static string Data(string name) { return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", name); }

        /// <summary>quiz.xml with descriptionAnswerCheck "auto": text boxes are scored by their patterns.</summary>
        public static readonly string Auto = Path.Combine(Path.GetTempPath(), "quiz-auto.xml");
        static Ui() { File.WriteAllText(Auto, File.ReadAllText(Data("quiz.xml")).Replace("<questions>", "<questions><descriptionAnswerCheck>auto</descriptionAnswerCheck>")); }

        public readonly FormMain Form = new FormMain();
        public readonly List<string> Seen = new List<string>();
        readonly Queue<Action<Form>> answers = new Queue<Action<Form>>();
        readonly HashSet<Form> handled = new HashSet<Form>();
        readonly Timer timer = new Timer { Interval = 20 };

        public Ui()
        {
            Form.Show();
            timer.Tick += (s, e) =>
            {
                Form dlg = Application.OpenForms.Cast<Form>().LastOrDefault(o => o != Form && o.Visible && !handled.Contains(o));
                if (dlg == null) return;
                handled.Add(dlg);
                Seen.Add(dlg.Text + "|" + Texts(dlg));
                // Posted, so that a dialog the answer opens (the timer does not tick inside its own Tick) is answered too.
                Action<Form> answer = answers.Count > 0 ? answers.Dequeue() : d => d.Close();
                dlg.BeginInvoke(answer, dlg);
            };
            timer.Start();
        }

        public void Dispose() { timer.Stop(); if (!Form.IsDisposed) Form.Close(); }

        static IEnumerable<Control> All(Control c) { return c.Controls.Cast<Control>().SelectMany(k => new[] { k }.Concat(All(k))); }
        static string Texts(Control c) { return string.Join("\n", All(c).Where(k => k is Label || k is RichTextBox).Select(k => k.Text.Replace("\r\n", "\n"))); }

        public T Get<T>(string name) where T : Control { return (T)Form.Controls.Find(name, true)[0]; }
        public Ui Answer(params Action<Form>[] next) { foreach (var a in next) answers.Enqueue(a); return this; }
        public void Click(string button) { Get<Button>(button).PerformClick(); }
        public string[] Column(int col) { return Get<ListView>("listView_qusItem").Items.Cast<ListViewItem>().Select(i => i.SubItems[col].Text).ToArray(); }
        public string[] RightAnswers() { return All(Form).OfType<Label>().Select(l => l.Text).Where(t => t.StartsWith("解答：")).ToArray(); }

        public void Menu(string name)
        {
            Func<ToolStripItemCollection, ToolStripMenuItem> find = null;
            find = items => items.OfType<ToolStripMenuItem>().Select(i => i.Name == name ? i : find(i.DropDownItems)).FirstOrDefault(i => i != null);
            find(Form.MainMenuStrip.Items).PerformClick();
        }

        /// <summary>Calls a FormMain handler that has no public way in (list view column click, double click).</summary>
        public void Handler(string name, EventArgs e)
        {
            typeof(FormMain).GetMethod(name, BindingFlags.NonPublic | BindingFlags.Instance).Invoke(Form, new object[] { Get<ListView>("listView_qusItem"), e });
        }

        public void ListTab() { Get<TabControl>("tabControl1").SelectedIndex = 1; Application.DoEvents(); }
        public void Load(string path) { Answer(FileName(path)).Menu("Read_Question_RToolStripMenuItem"); }
        public void Save(string menu, string path) { Answer(FileName(path)).Menu(menu); }

        public static Action<Form> Press(string text)
        {
            return d => All(d).OfType<Button>().First(b => b.Text == text).PerformClick();
        }

        public static Action<Form> Set(string control, string text, string press = "OK")
        {
            return d => { d.Controls.Find(control, true)[0].Text = text; Press(press)(d); };
        }

        /// <summary>Answers Mono's file dialog: the editable combo box takes the name, then Open/Save.</summary>
        public static Action<Form> FileName(string path)
        {
            return d =>
            {
                All(d).OfType<ComboBox>().First(c => c.DropDownStyle != ComboBoxStyle.DropDownList).Text = path;
                All(d).OfType<Button>().First(b => b.Text == "Open" || b.Text == "Save").PerformClick();
            };
        }
    }
}
