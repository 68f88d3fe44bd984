' Renders text into a barcode bitmap with the ZXing BarcodeWriter, using the caller's format and
' pixel size. Any failure is logged as critical, and Nothing is returned instead of an exception.
Imports ZXing
Imports ZXing.Common
Imports CommonDll
Public Module ModuleZxing

    ''' <summary>
    ''' 生成二维码
    ''' </summary>
    ''' <param name="content">二维码内容</param>
    ''' <param name="barcodFormat">格式，是个枚举，例如ZXing.BarcodeFormat.QR_CODE</param>
    ''' <param name="height">图片高度</param>
    ''' <param name="width">图片宽度</param>
    ''' <returns></returns>
    Public Function CreateBarcode(ByVal content As String,
                                          ByVal barcodFormat As BarcodeFormat,
                                          ByVal height As Integer,
                                          ByVal width As Integer) As Bitmap

        Try
            Dim barcodeWriter = New BarcodeWriter()
            barcodeWriter.Format = barcodFormat '设置格式
            ' The options object sets only height and width, so all other encoding hints keep
            ' their library defaults.
            Dim encodeOption = New EncodingOptions() '设置参数 
            encodeOption.Height = height
            encodeOption.Width = width '宽度
            barcodeWriter.Options = encodeOption
            Return barcodeWriter.Write(content) '返回图片
        Catch ex As Exception
            ' Exceptions are swallowed after logging, such as content the chosen format cannot
            ' encode, so callers must check the result for Nothing.
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "CreateBarcode")
        End Try
        Return Nothing
    End Function

End Module
