/*
 * Subclasses ThemesProvider, adding only a public parameterless constructor and no new behavior.
 */
using DevExpress.Web.ASPxClasses.Internal;
namespace DevExpress.Web.ASPxThemes {
    public class ThemesProviderEx : ThemesProvider {
        public ThemesProviderEx() { }
    }
}
