/*
 * Converts between Font and FontSettings; ToFont builds the font from only the settings' Name and
 * Size.
 */
using System.Drawing;
using SyraVik.Workshop.Settings;

namespace SyraVik.Workshop.Converters
{
    public static class FontConverter
    {
        public static Font ToFont(FontSettings settings)
        {
            return new Font(settings.Name, settings.Size);
        }

        public static FontSettings ToFontSettings(Font font)
        {
            return new FontSettings(font);
        }
    }
}
