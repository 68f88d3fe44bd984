' Converts a map line into a new point, copying its name, type, style, visibility and display
' settings.
Namespace Mapx
Public Module ModuleMapx
    Function FromMML(mml As MMLine) As NetLibrary.Mapx.MMapPoint
        ' Only the first vertex gives X and Y, so pts needs at least one element.
        Dim objPoint As New NetLibrary.Mapx.MMapPoint With {
            .PtName = mml.infoName, .X = mml.pts(0).X, .Y = mml.pts(0).Y, .PointType = mml.lineType, .LineWidth = mml.lineWidth,
            .LineColorInt = mml.LineColorInt, .IsVisible = mml.isVisible, .LineSn = mml.sn, .IsShowAll = mml.IsShowAll, .DisplayContent = mml.DisplayContent
        }
        Return objPoint
    End Function
End Module
End Namespace
