using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace tester
{
	/// <summary>
	/// Form for output result. 
	/// </summary>
	public partial class FormCheck : Form
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		/// <param name="entryData"> List of results</param>
		/// <param name="defaultData"> Default result</param>
		public FormCheck(List<string> entryData, string defaultData)
		{
			InitializeComponent();

			foreach (string data in entryData)
			{
				this.comboBox_result.Items.Add(data);
			}
			// The list is drop-down only, so Text should name one of entryData.
			this.comboBox_result.Text = defaultData;
		}

		/// <summary>
		/// callback function from button_ok.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void button_ok_Click(object sender, EventArgs e)
		{
			Close();
		}

		/// <summary>
		/// Callback function from FormCheck.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void FormCheck_FormClosed(object sender, FormClosedEventArgs e)
		{
			// This runs however the dialog closes, so the owner always receives the selection. The
			// owner must be a FormMain.
			FormMain fm = Owner as FormMain;
			fm.setTestResult(this.comboBox_result.Text);
		}
	}
}
