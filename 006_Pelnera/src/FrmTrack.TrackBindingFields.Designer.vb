Partial Class FrmTrack
    Inherits WeifenLuo.WinFormsUI.Docking.DockContent

    Friend WithEvents TrackDataBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents ColumnIsValide As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
