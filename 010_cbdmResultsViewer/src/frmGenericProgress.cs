using System;
using System.Drawing;
using System.Windows.Forms;

namespace cbdmResultsViewer
{
	/// <summary>
	/// Shows the progress of a worker (IProgress) and closes when it finishes; without a worker the bar
	/// runs as a marquee until ForceClose. While LockedVisible, the user cannot close it.
	/// </summary>
	public class frmGenericProgress : Form
	{
		private ProgressBar pbar;
		private bool _forceClose;
		private volatile bool _finished;

		public bool LockedVisible { get; set; }

		public frmGenericProgress()
		{
			InitializeComponent();
		}

		public frmGenericProgress(IProgress worker)
			: this()
		{
			pbar.Style = ProgressBarStyle.Continuous;
			worker.ProgressUpdated += (s, e) => this.SafeInvoke(() => pbar.Value = e.Percent);
			worker.Finished += (s, e) =>
			{
				_finished = true;
				if (IsHandleCreated)
				{
					this.SafeInvoke(ForceClose);
				}
			};
		}

		public void SetTitle(string title)
		{
			Text = title;
		}

		public void ForceClose()
		{
			_forceClose = true;
			Close();
		}

		protected override void OnShown(EventArgs e)
		{
			base.OnShown(e);
			// The worker may have finished before the form was shown.
			if (_finished)
			{
				ForceClose();
			}
		}

		protected override void OnFormClosing(FormClosingEventArgs e)
		{
			if (LockedVisible && !_forceClose)
			{
				e.Cancel = true;
			}
			base.OnFormClosing(e);
		}

		private void InitializeComponent()
		{
			pbar = new ProgressBar { Name = "pbar", Style = ProgressBarStyle.Marquee, Location = new Point(12, 12), Size = new Size(300, 23) };
			Controls.Add(pbar);
			ClientSize = new Size(324, 47);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			Name = "frmGenericProgress";
		}
	}
}
