// Stand-in for the base class of DevExpress's web controls that ThemesProviderEx extends;
// DevExpress is served by no registry here. It holds only what the project calls.
namespace DevExpress.Web.ASPxClasses.Internal {
    public class ThemesProvider {
        public ThemesProvider() { }
    }
}
