// STAND-IN for Windows Media Player's ActiveX control (AxWMPLib.AxWindowsMediaPlayer), a Windows
// COM component not to be had here. It has only the members the MediaControl calls, and plays
// nothing: it shows what it was told to play.
using System.IO;
using System.Windows.Forms;

namespace AxWMPLib
{
    public class AxWindowsMediaPlayer : Label
    {
        public AxWindowsMediaPlayer()
        {
            Ctlcontrols = new PlayerControls(this);
        }

        public string URL { get; set; }

        public PlayerControls Ctlcontrols { get; private set; }

        public class PlayerControls
        {
            private readonly AxWindowsMediaPlayer player;

            public PlayerControls(AxWindowsMediaPlayer player)
            {
                this.player = player;
            }

            public void play()
            {
                player.Text = "Playing " + Path.GetFileName(player.URL);
            }
        }
    }
}
