using System.Drawing;
using System.Drawing.Text;
using System.Linq;

namespace CanLoggerApp
{
    /// <summary>
    /// Creates the icon font the tool buttons draw their glyphs with. The first installed family
    /// of the names below is used; where none is installed, the default font stands in.
    /// </summary>
    public static class MaterialIconFont
    {
        private static readonly string[] FamilyNames =
        {
            "Material Symbols Outlined", "Material Symbols Rounded", "Material Symbols Sharp", "Material Icons"
        };

        private static FontFamily _family;
        private static bool _searched;

        public static Font Create(float size)
        {
            return new Font(IconFamily(), size, FontStyle.Regular, GraphicsUnit.Point);
        }

        private static FontFamily IconFamily()
        {
            if (!_searched)
            {
                using (InstalledFontCollection installed = new InstalledFontCollection())
                {
                    _family = FamilyNames.Select(name => installed.Families.FirstOrDefault(f => f.Name == name))
                        .FirstOrDefault(f => f != null);
                }
                _searched = true;
            }
            return _family ?? SystemFonts.DefaultFont.FontFamily;
        }
    }
}
