// Stand-in for Gizmox.WebGUI.Forms.Skins.Theme: the web skin a theme class describes. WinForms
// draws its own look, so a theme holds nothing here.
namespace Gizmox.WebGUI.Forms.Skins
{
    public class Theme
    {
    }
}
