using Eto.WinForms.Forms;

namespace Eliza.Forms
{
    /// <summary>
    /// The main chat window, Form1, as an Eto form.
    /// </summary>
    public class MainForm : Eto.Forms.Form
    {
        public MainForm() : base(new NativeFormHandler(new Form1()))
        {
        }
    }
}
