using System.IO;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor
{
    /// <summary>The compiler's output beside the XML it compiled, as the extended compile shows them after a warning or a failure.</summary>
    public class CompilerOutput : Form
    {
        private readonly RichTextBox output = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, WordWrap = false };
        private readonly RichTextBox xml = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, WordWrap = false };

        public CompilerOutput()
        {
            Text = "Compiler Output";
            ClientSize = new System.Drawing.Size(700, 480);
            var tabs = new TabControl { Dock = DockStyle.Fill };
            tabs.TabPages.Add(new TabPage("Output") { Controls = { output } });
            tabs.TabPages.Add(new TabPage("XML") { Controls = { xml } });
            var close = new Button { Text = "Close", Dock = DockStyle.Bottom, DialogResult = DialogResult.OK };
            Controls.Add(tabs);
            Controls.Add(close);
            AcceptButton = CancelButton = close;
        }

        public void WriteOutput(string text)
        {
            output.AppendText(text);
        }

        /// <summary>Shows the XML file; a compile that wrote none leaves the page empty.</summary>
        public void LoadXml(string fileName)
        {
            xml.Text = File.Exists(fileName) ? File.ReadAllText(fileName) : string.Empty;
        }
    }
}
