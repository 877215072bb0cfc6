/*
 * Shows a window whose two buttons each build a new MySource and MySink, subscribe the sink's
 * handler to SomeEvent, and publish. One button fires twice directly; the other fires once through
 * FireEventAsync.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace EventsDemo
{
	public class EventsClient : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button m_FireAsync;
		private System.Windows.Forms.Button m_Button;
		
		public EventsClient()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

		private void InitializeComponent()
		{
			this.m_Button = new System.Windows.Forms.Button();
			this.m_FireAsync = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// m_Button
			// 
			this.m_Button.Location = new System.Drawing.Point(80, 24);
			this.m_Button.Name = "m_Button";
			this.m_Button.Size = new System.Drawing.Size(96, 23);
			this.m_Button.TabIndex = 0;
			this.m_Button.Text = "Publish Events";
			this.m_Button.Click += new EventHandler(OnPublish);
			// 
			// m_FireAsync
			// 
			this.m_FireAsync.Location = new System.Drawing.Point(80, 72);
			this.m_FireAsync.Name = "m_FireAsync";
			this.m_FireAsync.Size = new System.Drawing.Size(96, 23);
			this.m_FireAsync.TabIndex = 0;
			this.m_FireAsync.Text = "Publish Async";
			this.m_FireAsync.Click += new EventHandler(OnPublishAsync);
			// 
			// EventsClient
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(256, 133);
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.m_Button, this.m_FireAsync});
			this.Name = "EventsClient";
			this.Text = "EventsHelper Demo";
			this.ResumeLayout(false);

		}
		#region Main
		/// <summary>
		/// The main entry point for the application.
		/// </summary>
		[STAThread]
		static void Main() 
		{
			// Runs the message loop until this form closes.
			Application.Run(new EventsClient());
		}
		#endregion

		private void OnPublish(object sender, System.EventArgs e)
		{
			MySource src = new MySource();
			MySink snk = new MySink();
			src.SomeEvent += new SomeDelegate(snk.OnSomeEvent);
			// Publishes twice, so the handler runs once per call.
			src.FireEvent(1, "AAA");
			src.FireEvent(2, "BBB");
		}

		private void OnPublishAsync(object sender, System.EventArgs e)
		{
			MySource src = new MySource();
			MySink snk = new MySink();
			src.SomeEvent += new SomeDelegate(snk.OnSomeEvent);
			// Subscribing the same handler again leaves two entries in the event's invocation
			// list.
			src.SomeEvent += new SomeDelegate(snk.OnSomeEvent);
			src.FireEventAsync(1, "AAA");
		}
	}
}
