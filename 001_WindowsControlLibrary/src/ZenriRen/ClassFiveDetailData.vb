' Holds one detail line of a five-sheet document and converts it to and from a flat comma-joined
' text form. ToString writes 21 values in a fixed order, starting with the creation date as UTC
' milliseconds, and FromStr reads the same 21 values back in the same order from an array,
' starting at a given index. The two orders must stay in step, so adding or moving a field means
' changing both methods.
Namespace ZenriRen
Public Class ClassFiveDetailData
    Public Property category_description As String = "" '类别描述
    Public Property category_code As String = "" '类别编码
    ''' <summary>
    ''' -1 stands for no category; the constructor does not reset it.
    ''' </summary>
    Public Property category_id As Double = -1

    Public Property sn As Integer '项目顺序号
    Public Property createDate As Date = Now
    Public Property machine_model As String '机头型号
    Public Property blade_model As String '叶片号

    Public Property Serial_Number As String '序列号
    Public Property Batch_Number As String '批次号
    Public Property Cancel_Quantity As Integer '取消数量
    Public Property Receive_Amount As Integer '合同数量
    Public Property Load_Amount As Integer '已送数量
    Public Property Require_Quantity As Integer '需求数量
    Public Property Unit_Of_Measure As String '单位
    Public Property item_desc As String '叶片描述
    Public Property item_num As String '叶片物料

    Public Property category_Type As EnumZenriRenCategory_Type = EnumZenriRenCategory_Type.未定义 '1:叶片,2:发电机,3:充电器,4:变流器,5:平衡主轴,6:液压马达,7:滤芯,99:其他
    Public Property Line_Number As String '行项目号
    Public Property Header_Id As String '顺序号-外键

    Public Property Line_Id As Integer '关联序列号(标量序列号行)
    Public Property remarks As String

    ''' <summary>
    ''' Sets empty strings, zero quantities and -1 for sn and Line_Id, so an unfilled record
    ''' serializes without Nothing values.
    ''' </summary>
    Public Sub New()
        With Me
            .Batch_Number = ""
            .blade_model = ""
            .Cancel_Quantity = 0
            .category_Type = EnumZenriRenCategory_Type.未定义
            .createDate = Now
            .Header_Id = ""
            .item_desc = ""
            .item_num = ""
            .Line_Id = -1
            .Line_Number = ""
            .Load_Amount = 0
            .machine_model = ""
            .Receive_Amount = 0
            .remarks = ""
            .Require_Quantity = 0
            .Serial_Number = ""
            .sn = -1
            .Unit_Of_Measure = ""
        End With
    End Sub

    Public Overrides Function ToString() As String
        Dim f As Integer = category_Type
        With Me
            ' Field order here is the format FromStr expects. category_Type is written through
            ' string concatenation, which gives its numeric enum value, for example 1.
            Return ConvertDateToUtcMs(.createDate) & "," &
            .Batch_Number & "," &
            .blade_model & "," &
            .Cancel_Quantity & "," &
            .Header_Id & "," &
            .item_desc & "," &
            .item_num & "," &
            category_Type & "," &
            .Line_Id & "," &
            .Line_Number & "," &
            .Load_Amount & "," &
            .machine_model & "," &
            .Receive_Amount & "," &
            .Require_Quantity & "," &
            .Serial_Number & "," &
            .sn & "," &
            .Unit_Of_Measure & "," &
            Me.remarks & "," &
            .category_code & "," &
            .category_description & "," &
            .category_id
        End With
    End Function
    ''' <summary>
    ''' i is the index of the first of 21 consecutive values, read from i to i + 20. The length
    ''' check only requires 16 elements and ignores i, so a short array throws inside the block and
    ''' gives False, with the fields assigned so far left changed.
    ''' </summary>
    Public Function FromStr(ByVal recArr() As String, ByVal i As Integer) As Boolean
        Try
            If recArr.Length < 16 Then Return False
            With Me
                .createDate = GetDateFromUtcMs(recArr(i))
                i += 1
                .Batch_Number = recArr(i)
                i += 1
                .blade_model = recArr(i)
                i += 1
                ' String-to-number conversions are implicit, so "3" becomes 3, and non-numeric
                ' text throws and makes the method return False.
                .Cancel_Quantity = recArr(i)
                i += 1
                .Header_Id = recArr(i)
                i += 1
                .item_desc = recArr(i)
                i += 1
                .item_num = recArr(i)
                i += 1
                ' Needs the numeric code, matching what ToString writes.
                .category_Type = recArr(i)
                i += 1
                .Line_Id = recArr(i)
                i += 1
                .Line_Number = recArr(i)
                i += 1
                .Load_Amount = recArr(i)
                i += 1
                .machine_model = recArr(i)
                i += 1
                .Receive_Amount = recArr(i)
                i += 1
                .Require_Quantity = recArr(i)
                i += 1
                .Serial_Number = recArr(i)
                i += 1
                .sn = recArr(i)
                i += 1
                .Unit_Of_Measure = recArr(i)
                i += 1
                .remarks = recArr(i)
                i += 1
                .category_code = recArr(i)
                i += 1
                .category_description = recArr(i)
                i += 1
                ' category_id is parsed as a Double, so text such as "12.0" is accepted.
                .category_id = recArr(i)
                i += 1
            End With
            Return True
        Catch ex As Exception
            My.Application.Log.WriteException(ex, TraceEventType.Critical, "ClassFiveDetailData_FromStr")
        End Try
        Return False
    End Function
End Class
End Namespace
