/*
 * Opens a serial port from the settings passed in and shows each reading in a read-only text box
 * until the form closes. If building or opening the port throws, only the status label changes and
 * no readings arrive. Each DataReceived event reads what is buffered, removes the ignored
 * characters and surrounding whitespace, and hands the text to the UI thread. Closing the form
 * unhooks the handler before it closes and disposes the port.
 */
using System;
using System.Drawing;
using System.IO.Ports;
using System.Windows.Forms;
using TorroTec;
using TorroTec_Resources = TorroTec.TorroTec_Resources;

namespace CALNEVIO
{
    /// <summary>
    /// Tries caliper settings before they are saved (SystemConfiguration, caliper tab): opens the serial port with the
    /// given values, as data entry does, and shows each reading the caliper sends, without the ignored characters.
    /// </summary>
    internal class CaliperSettingsTest : FormTemplate
    {
        /// <summary>
        /// Every character in this string is removed from a reading wherever it appears; it is not
        /// matched as a whole substring.
        /// </summary>
        private readonly string IgnoredCharacters;
        private SerialPort CommPort;

        public CaliperSettingsTest(int comPortNumber, int baudRate, int parityIndex, int dataBits, int stopBitsIndex, string ignoredCharacters)
        {
            InitializeComponent();
            IgnoredCharacters = ignoredCharacters ?? string.Empty;
            try
            {
                // The parity and stop-bit indexes are cast straight to the Parity and StopBits
                // enums, so they must follow those enums' numbering.
                CommPort = new SerialPort(string.Format("COM{0}", comPortNumber), baudRate, (Parity)parityIndex, dataBits, (StopBits)stopBitsIndex);
                CommPort.DtrEnable = true;
                CommPort.RtsEnable = true;
                CommPort.NewLine = "\r";
                CommPort.Open();
                CommPort.DataReceived += ReadCaliper;
                StatusLabel.Text = TorroTec_Resources.Resources.Caliper1 + ": " + CommPort.PortName;
            }
            catch (Exception)
            {
                StatusLabel.Text = TorroTec_Resources.Resources.FailedToInitializeTheCaliperPleaseVerifyYourSettings;
            }
        }

        /// <summary>
        /// A caliper reading with the ignored characters taken out.
        /// </summary>
        internal string CleanReading(string reading)
        {
            // Example: ignored "mm" and reading " 12.34mm\r" removes each 'm' to give " 12.34\r",
            // and Trim then returns "12.34".
            string result = reading ?? string.Empty;
            foreach (char c in IgnoredCharacters)
                result = result.Replace(c.ToString(), string.Empty);
            return result.Trim();
        }

        // runs on the serial port's thread
        private void ReadCaliper(object sender, SerialDataReceivedEventArgs e)
        {
            string reading = CleanReading(CommPort.ReadExisting());
            // A chunk that is empty once cleaned, such as a lone carriage return, adds no line.
            if (reading.Length == 0) return;
            // BeginInvoke queues the append on the UI thread without blocking the port's thread.
            // Each event's chunk becomes its own line, so a reading split over two events shows as
            // two lines.
            BeginInvoke(new Action(() => ReadingsTextBox.AppendText(reading + Environment.NewLine)));
        }

        private void CloseButton_Click(object sender, EventArgs e)
        {
            Close();
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            if (CommPort != null)
            {
                // Unhooking first stops further DataReceived events from reaching ReadCaliper
                // before the port is closed and set to null.
                CommPort.DataReceived -= ReadCaliper;
                if (CommPort.IsOpen) CommPort.Close();
                CommPort.Dispose();
                CommPort = null;
            }
            base.OnFormClosed(e);
        }

        #region Designer

        private Label StatusLabel;
        private TextBox ReadingsTextBox;
        private Button CloseButton;

        private void InitializeComponent()
        {
            StatusLabel = new Label();
            ReadingsTextBox = new TextBox();
            CloseButton = new Button();
            SuspendLayout();
            //
            // StatusLabel
            //
            StatusLabel.Location = new Point(12, 9);
            StatusLabel.Name = "StatusLabel";
            StatusLabel.Size = new Size(360, 40);
            //
            // ReadingsTextBox
            //
            ReadingsTextBox.Location = new Point(12, 52);
            ReadingsTextBox.Multiline = true;
            ReadingsTextBox.Name = "ReadingsTextBox";
            ReadingsTextBox.ReadOnly = true;
            ReadingsTextBox.ScrollBars = ScrollBars.Vertical;
            ReadingsTextBox.Size = new Size(360, 160);
            //
            // CloseButton
            //
            CloseButton.DialogResult = DialogResult.Cancel;
            CloseButton.Location = new Point(297, 220);
            CloseButton.Name = "CloseButton";
            CloseButton.Size = new Size(75, 25);
            CloseButton.Text = TorroTec_Resources.Resources.Close1;
            CloseButton.Click += CloseButton_Click;
            //
            // CaliperSettingsTest
            //
            CancelButton = CloseButton;
            ClientSize = new Size(384, 257);
            Controls.Add(StatusLabel);
            Controls.Add(ReadingsTextBox);
            Controls.Add(CloseButton);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            Name = "CaliperSettingsTest";
            Text = TorroTec_Resources.Resources.Caliper1;
            ResumeLayout(false);
        }

        #endregion
    }
}
