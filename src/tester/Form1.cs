/*
 * Runs a PaseoPixelTester on a background thread when Start is pressed. The status label then
 * shows the string the run returns, or the message of any exception it throws. Stop sets the stop
 * flag on the most recent tester. Every tester this form creates shares the form's single
 * ThreadManagement.
 */
using System;
using System.Threading;
using System.Windows.Forms;

namespace Tester
{
    /// <summary>
    /// The operator's window: the hex file path, the flashing box, the test type, Start and Stop,
    /// and the status line the tester writes to from its worker thread.
    /// </summary>
    public class Form1 : Form
    {
        public TextBox textBoxPath;
        public CheckBox checkBoxFlashing;
        private NumericUpDown numericUpDownTest;
        private Label labelStatus;
        private Button buttonStart;
        private Button buttonStop;

        private ThreadManagement myThread = new ThreadManagement();
        private PaseoPixelTester myTester;

        [STAThread]
        static void Main()
        {
            Application.Run(new Form1());
        }

        public Form1()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.textBoxPath = new TextBox();
            this.checkBoxFlashing = new CheckBox();
            this.numericUpDownTest = new NumericUpDown();
            this.labelStatus = new Label();
            this.buttonStart = new Button();
            this.buttonStop = new Button();
            this.SuspendLayout();
            // 
            // textBoxPath
            // 
            this.textBoxPath.Location = new System.Drawing.Point(12, 12);
            this.textBoxPath.Name = "textBoxPath";
            this.textBoxPath.Size = new System.Drawing.Size(360, 20);
            // 
            // checkBoxFlashing
            // 
            this.checkBoxFlashing.Location = new System.Drawing.Point(12, 40);
            this.checkBoxFlashing.Name = "checkBoxFlashing";
            this.checkBoxFlashing.Size = new System.Drawing.Size(100, 24);
            this.checkBoxFlashing.Text = "Flashing";
            // 
            // numericUpDownTest
            // 
            this.numericUpDownTest.Location = new System.Drawing.Point(120, 42);
            this.numericUpDownTest.Minimum = 1;
            this.numericUpDownTest.Maximum = 3;
            this.numericUpDownTest.Name = "numericUpDownTest";
            this.numericUpDownTest.Size = new System.Drawing.Size(50, 20);
            this.numericUpDownTest.Value = 1;
            // 
            // buttonStart
            // 
            this.buttonStart.Location = new System.Drawing.Point(216, 40);
            this.buttonStart.Name = "buttonStart";
            this.buttonStart.Size = new System.Drawing.Size(75, 24);
            this.buttonStart.Text = "Start";
            this.buttonStart.Click += new EventHandler(this.buttonStart_Click);
            // 
            // buttonStop
            // 
            this.buttonStop.Location = new System.Drawing.Point(297, 40);
            this.buttonStop.Name = "buttonStop";
            this.buttonStop.Size = new System.Drawing.Size(75, 24);
            this.buttonStop.Text = "Stop";
            this.buttonStop.Click += new EventHandler(this.buttonStop_Click);
            // 
            // labelStatus
            // 
            this.labelStatus.Location = new System.Drawing.Point(12, 72);
            this.labelStatus.Name = "labelStatus";
            this.labelStatus.Size = new System.Drawing.Size(360, 36);
            // 
            // Form1
            // 
            this.ClientSize = new System.Drawing.Size(384, 116);
            this.Controls.Add(this.textBoxPath);
            this.Controls.Add(this.checkBoxFlashing);
            this.Controls.Add(this.numericUpDownTest);
            this.Controls.Add(this.buttonStart);
            this.Controls.Add(this.buttonStop);
            this.Controls.Add(this.labelStatus);
            this.Name = "Form1";
            this.Text = "Fixture Tester";
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Safe from any thread: a call from the worker is passed to the window's thread.
        /// </summary>
        public void SetTextField(string text)
        {
            if (this.labelStatus.InvokeRequired)
            {
                // BeginInvoke queues the call on the label's thread without waiting, so the worker
                // goes on; when the call runs again there, it takes the else branch.
                this.labelStatus.BeginInvoke(new Action<string>(SetTextField), text);
            }
            else
            {
                this.labelStatus.Text = text;
            }
        }

        private void buttonStart_Click(object sender, EventArgs e)
        {
            // The value is read on the UI thread before the worker starts, and the spinner keeps
            // it between 1 and 3.
            int testType = (int)numericUpDownTest.Value;
            myTester = new PaseoPixelTester(myThread, this, testType);
            // The local copy keeps the worker tied to this run's tester if Start is pressed again
            // and replaces myTester.
            PaseoPixelTester tester = myTester;
            new Thread(() =>
            {
                string result;
                try
                {
                    result = tester.start(testType);
                }
                catch (Exception ex)
                {
                    // A bad hex file (ManageHexFile) ends the run with its message.
                    result = ex.Message;
                }
                SetTextField(result);
            }) { IsBackground = true }.Start();
        }

        private void buttonStop_Click(object sender, EventArgs e)
        {
            if (myTester != null)
            {
                myTester.setStopThread(true);
            }
        }
    }
}
