using Microsoft.VisualBasic;
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

namespace calmindst
{
	public class Form1 : Form
	{
		private IContainer components;

		[STAThread]
		public static void Main()
		{
			Application.Run(new Form1());
		}

		public Form1()
		{
			base.Load += new EventHandler(Form1_Load);
			this.InitializeComponent();
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			base.Dispose(disposing);
		}

		[DebuggerStepThrough]
		private void InitializeComponent()
		{
			base.AutoScaleBaseSize = new Size(5, 13);
			base.ClientSize = new Size(104, 19);
			base.ControlBox = false;
			base.MaximizeBox = false;
			base.MinimizeBox = false;
			base.Name = "Form1";
			base.ShowInTaskbar = false;
			base.TransparencyKey = Color.Transparent;
			base.WindowState = FormWindowState.Minimized;
		}

		private void Form1_Load(object sender, EventArgs e)
		{
			FileSystem.FileOpen(1, FileSystem.CurDir() + "\\fs", OpenMode.Output);
			FileSystem.PrintLine(1, 2);
			FileSystem.FileClose(1);
			Process.Start(FileSystem.CurDir() + "\\calmind.lnk");
			Environment.Exit(0);
		}
	}
}
