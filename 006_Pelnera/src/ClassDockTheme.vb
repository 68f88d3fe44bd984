Imports WeifenLuo.WinFormsUI.Docking

''' <summary>
''' The theme of FrmMain.DockPanelMain. DockPanelSuite 3 shows a DockContent only on a DockPanel
''' whose Theme is not its built-in default, and its package brings no theme of its own; this one
''' takes the default theme's colours and window factories as they are, and its skin or the one the
''' designer gives.
''' </summary>
Public Class ClassDockTheme
    Inherits ThemeBase

    Public Sub New(ByVal basis As ThemeBase, Optional ByVal dockSkin As DockPanelSkin = Nothing)
        Skin = If(dockSkin, basis.Skin)
        ColorPalette = basis.ColorPalette
        ImageService = basis.ImageService
        PaintingService = basis.PaintingService
        With basis.Extender
            Extender.DockPaneFactory = .DockPaneFactory
            Extender.FloatWindowFactory = .FloatWindowFactory
            Extender.DockWindowFactory = .DockWindowFactory
            Extender.DockPaneCaptionFactory = .DockPaneCaptionFactory
            Extender.DockPaneStripFactory = .DockPaneStripFactory
            Extender.AutoHideStripFactory = .AutoHideStripFactory
            Extender.AutoHideWindowFactory = .AutoHideWindowFactory
            Extender.PaneIndicatorFactory = .PaneIndicatorFactory
            Extender.PanelIndicatorFactory = .PanelIndicatorFactory
            Extender.DockOutlineFactory = .DockOutlineFactory
            Extender.DockIndicatorFactory = .DockIndicatorFactory
            Extender.DockPaneSplitterControlFactory = .DockPaneSplitterControlFactory
            Extender.WindowSplitterControlFactory = .WindowSplitterControlFactory
        End With
    End Sub
End Class
