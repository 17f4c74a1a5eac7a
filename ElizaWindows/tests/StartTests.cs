/*
 * Runs an Eto WinForms application with MainForm, closes its native window once shown, and checks
 * that the window which raised Shown was a Form1, so the run returned after showing it.
 */
using Eliza.Forms;
using Eto.Forms;
using Xunit;

namespace Eliza.Windows.Tests
{
    public class StartTests
    {
        [Fact]
        public void RunShowsTheChatWindowUntilItCloses()
        {
            var application = new Application(Eto.Platforms.WinForms);
            var mainForm = new MainForm();
            object shown = null;
            var window = (System.Windows.Forms.Form)mainForm.ControlObject;
            window.Shown += (sender, e) => { shown = sender; window.BeginInvoke(new System.Action(window.Close)); };
            application.Run(mainForm);
            Assert.IsType<Form1>(shown);
        }
    }
}
