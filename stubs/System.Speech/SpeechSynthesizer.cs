// Stand-in for System.Speech, which Mono lacks: the speech device is Debian's espeak-ng.
using System.Diagnostics;

namespace System.Speech.Synthesis
{
    public class SpeechSynthesizer
    {
        /// <summary>
        /// Hands the text to espeak-ng and returns at once, so the caller goes on while it talks.
        /// </summary>
        public void SpeakAsync(string textToSpeak)
        {
            var espeak = Process.Start(new ProcessStartInfo("espeak-ng") { UseShellExecute = false, RedirectStandardInput = true });
            espeak.StandardInput.Write(textToSpeak);
            espeak.StandardInput.Close();
        }
    }
}
