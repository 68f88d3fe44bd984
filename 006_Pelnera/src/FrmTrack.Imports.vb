Imports System.Drawing.Drawing2D

Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.MapProviders


Imports WindowsControlLibrary
Imports WindowsControlLibrary.PublicClass.NetWorkOperation
Imports WindowsControlLibrary.PublicClass.ComponentOperator
Imports WindowsControlLibrary.PublicClass.FileOperator
Imports WindowsControlLibrary.PublicClass.GMapOperator
Imports WindowsControlLibrary.PublicClass
Imports WeifenLuo.WinFormsUI.Docking
Imports WindowsControlLibrary.PublicClass.ConfigClass
Imports NetLibrary
Imports CommonDll
Imports PublicClass

Partial Public Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    'Required by the Control Designer

End Class
