using System;
using System.Collections.Concurrent;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using TorroTec;

namespace BacLink
{
    /// <summary>
    /// The window shown while a conversion runs: its messages, the percentage read, the number of
    /// isolates converted and the unknown codes met. The conversion thread reports through the
    /// handlers, which pass to the window's thread. The conversion waits until the window is
    /// shown (Globals.ConversionProgressLoadCompleted).
    /// </summary>
    internal class ConversionProgress : FormTemplate
    {
        private readonly ListBox MessagesListBox = new ListBox { Dock = DockStyle.Fill, HorizontalScrollbar = true };
        private readonly ProgressBar ConversionProgressBar = new ProgressBar { Dock = DockStyle.Top, Maximum = 100 };
        private readonly Label RowCountLabel = new Label { Dock = DockStyle.Top, Height = 24, TextAlign = ContentAlignment.MiddleLeft };
        private readonly Button Cancel_Button = new Button { Dock = DockStyle.Bottom, Height = 30 };
        // The conversion's messages wait here and are shown together a few times a second: one
        // list item per message from the worker (tens of thousands of new codes) would keep the
        // window too busy to answer Cancel.
        private readonly ConcurrentQueue<string> _waitingMessages = new ConcurrentQueue<string>();
        private readonly Timer MessagesTimer = new Timer { Interval = 250 };

        /// <summary>Set when the conversion has ended; the window may then be closed.</summary>
        public bool ConversionCompleted { get; set; }

        public ConversionProgress()
        {
            ClientSize = new Size(600, 400);
            Controls.Add(MessagesListBox);
            Controls.Add(RowCountLabel);
            Controls.Add(ConversionProgressBar);
            Controls.Add(Cancel_Button);
            Cancel_Button.Click += (s, e) => Globals.UserCancelConversion = true;
            Shown += (s, e) => Globals.ConversionProgressLoadCompleted = true;
            MessagesTimer.Tick += (s, e) => ShowWaitingMessages();
            MessagesTimer.Start();
            Disposed += (s, e) => MessagesTimer.Dispose();
            FormClosing += (s, e) =>
            {
                // Closing the window before the end cancels the conversion.
                if (!ConversionCompleted)
                    Globals.UserCancelConversion = true;
            };
        }

        // The conversion's end closes and disposes the window while its ShowDialog still runs: under
        // Mono a window without its handle keeps ShowDialog waiting (and the questions after it
        // unanswered), so the window is disposed after ShowDialog has ended and taken its handle.
        protected override void Dispose(bool disposing)
        {
            if (disposing && Modal)
                HandleDestroyed += (s, e) => Owner.BeginInvoke(new Action(() => base.Dispose(true)));
            else
                base.Dispose(disposing);
        }

        protected override void ApplyTranslations()
        {
            Text = TorroTec_Resources.Resources.Messages;
            Cancel_Button.Text = TorroTec_Resources.Resources.Cancel;
        }

        private void OnWindowThread(Action action)
        {
            if (IsDisposed)
                return;
            if (InvokeRequired)
                BeginInvoke(action);
            else
                action();
        }

        public void ConversionMessageHandler(string message)
        {
            _waitingMessages.Enqueue(message ?? string.Empty);
        }

        private void ShowWaitingMessages()
        {
            if (_waitingMessages.IsEmpty)
                return;
            MessagesListBox.BeginUpdate();
            while (_waitingMessages.TryDequeue(out string message))
                MessagesListBox.Items.Add(message);
            MessagesListBox.EndUpdate();
            MessagesListBox.TopIndex = MessagesListBox.Items.Count - 1;
        }

        /// <summary>Messages given before the window existed, one per line.</summary>
        public void AcceptPrevisibleMessage(string messages)
        {
            foreach (string line in (messages ?? string.Empty).Split(new[] { "\r\n", "\n" }, StringSplitOptions.RemoveEmptyEntries))
                ConversionMessageHandler(line);
        }

        public void HandleNewCodeEvent(string variableName, string localCode, string specNum, string patientID)
        {
            ConversionMessageHandler($"{variableName}\t{localCode}\t{specNum}\t{patientID}");
        }

        public void HandleProgressUpdate(int percentCompleted)
        {
            OnWindowThread(() => ConversionProgressBar.Value = Math.Max(0, Math.Min(100, percentCompleted)));
        }

        public void HandleRowCountUpdate(long rowCount)
        {
            OnWindowThread(() => RowCountLabel.Text = TorroTec_Resources.Resources.NumberOfIsolates + " = " + rowCount);
        }

        public void HandleShowWaitCursor()
        {
            OnWindowThread(() => Cursor = Cursors.WaitCursor);
        }

        /// <summary>Writes the messages of the conversion to the message file (Globals.BacLinkMessageFile).</summary>
        public void GenerateMessageLog()
        {
            ShowWaitingMessages();
            using (var sw = new StreamWriter(Globals.ApplicationPath + Globals.BacLinkMessageFile, false))
            {
                foreach (object item in MessagesListBox.Items)
                    sw.WriteLine(item);
            }
        }
    }
}
