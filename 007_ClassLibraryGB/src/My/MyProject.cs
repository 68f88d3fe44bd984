// The My.Application that a Visual Basic project gets from its compiler, written out for this C# library:
// ModulePublic and ClassGB log their exceptions through My.MyProject.Application.Log.
namespace ClassLibraryGB.My {

    internal static class MyProject {

        private static readonly global::Microsoft.VisualBasic.ApplicationServices.ApplicationBase application =
            new global::Microsoft.VisualBasic.ApplicationServices.ApplicationBase();

        internal static global::Microsoft.VisualBasic.ApplicationServices.ApplicationBase Application {
            get { return application; }
        }
    }
}
