/*
 * A timed input dialog: qrCode stays empty unless button1 is clicked or Enter is pressed in
 * textBox1. The timer started on Load closes the form without setting a value. The focus handlers
 * keep pulling focus back to the text box.
 */
using System;
using System.Windows.Forms;

namespace TinyTerminalServiceApi
{
    public partial class qrForm : Form
    {
        public string qrCode = "";
        public qrForm(int timeout)
        {
            InitializeComponent();
            // The timeout is in seconds, so 30 becomes 30000 ms. A timeout of 0 or less gives an
            // Interval that System.Timers.Timer rejects with ArgumentException.
            this.timer1.Interval = timeout * 1000;
        }


        /// <summary>
        /// SynchronizingObject is the form, so Elapsed runs on the UI thread and Close is valid
        /// here.
        /// </summary>
        private void timer1_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            this.Close();
        }

        private void button1_Click(object sender, EventArgs e)
        {
            qrCode = this.textBox1.Text;
            this.Close();
        }


        private void textBox1_KeyUp(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
            {
                button1.PerformClick();
            }
        }

        private void textBox1_Leave(object sender, EventArgs e)
        {
            this.Focus();
            this.textBox1.Focus();
        }

        private void qrForm_Load(object sender, EventArgs e)
        {
            this.timer1.Enabled = true;
            this.textBox1.LostFocus += new System.EventHandler(this.textBox1_Leave);
            this.LostFocus += new System.EventHandler(this.textBox1_Leave);
            this.Leave += new System.EventHandler(this.textBox1_Leave);
            this.Focus();
            this.textBox1.Focus();
        }
    }

}
