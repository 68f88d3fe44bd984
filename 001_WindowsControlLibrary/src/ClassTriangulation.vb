' Estimates a location from measured points by averaging their positions on the sphere, weighting
' each point by its rxlevel. add appends points to two parallel arrays. location turns each
' latitude and longitude into a 3D unit vector, averages those vectors by weight, and converts the
' mean back to longitude and latitude. A shared StringBuilder collects a trace and is logged when
' a result is produced.
Imports NetLibrary.Mapx
Imports CommonDll

''' <summary>
''' 选址功能类
''' </summary>
''' <remarks></remarks>
Public Class ClassTriangulation


    ''' <summary>
    ''' coord and rxlevel stay index-aligned because add grows both by one. Points accumulate, so
    ''' every location call uses all points added so far.
    ''' </summary>
    Dim coord() As MMapPoint = New MMapPoint() {}
    Dim rxlevel() As Integer = New Integer() {}

    ''' <summary>
    ''' rxlevel取值,纬度20-40,经度常取115-116附近，直接400、600是不合格的值，
    ''' </summary>
    ''' <param name="coord"></param>
    ''' <param name="rxlevel"></param>
    ''' <remarks></remarks>
    Public Sub add(ByVal coord As MMapPoint, ByVal rxlevel As Integer)

        Array.Resize(Me.coord, Me.coord.Length + 1)
        Me.coord(Me.coord.Length - 1) = coord
        Array.Resize(Me.rxlevel, Me.rxlevel.Length + 1)
        Me.rxlevel(Me.rxlevel.Length - 1) = rxlevel
        sb.AppendLine(String.Format("添加x:{0},y:{1},rxlevel:{2}", coord.X, coord.Y, rxlevel))
    End Sub

    Private Const PI As Decimal = 3.14159265359D

    Dim sb As New System.Text.StringBuilder()

    Public Function location() As MMapPoint

        Try
            Dim Length As Integer = coord.Length
            Dim k(Length - 1) As Decimal

            Dim XX As Decimal
            Dim YY(Length - 1) As Decimal
            Dim XXLon(Length - 1) As Decimal

            Dim C As Double = 1000
            Dim sumx, sumy, sumz As Decimal
            For i As Integer = 0 To Length - 1 Step 1
                YY(i) = coord(i).Y / 180 * PI
                XXLon(i) = coord(i).X / 180 * PI
                ' The weight equals 10^((70 + rxlevel) / 20): rxlevel -60 gives about 3.16 and -80
                ' about 0.316, so each 20 units stronger multiplies the weight by 10.
                k(i) = (10 ^ ((130 + rxlevel(i) - 20 * Math.Log10(C)) / 20))

                XX += k(i)
                sumx += Math.Cos(YY(i)) * Math.Cos(XXLon(i)) * k(i)
                sumy += Math.Cos(YY(i)) * Math.Sin(XXLon(i)) * k(i)
                sumz += Math.Sin(YY(i)) * k(i)
                sb.AppendLine(String.Format("计算：x:{0},y:{1},rxlevel:{2}", YY(i), XXLon(i), rxlevel(i)))
            Next

            ' XX is the sum of the weights, which is zero when no points were added.
            If XX = 0 Then
                Return Nothing
            End If
            Dim x = sumx / XX
            Dim y = sumy / XX
            Dim z = sumz / XX


            Dim Hyp As Decimal = Math.Sqrt(x * x + y * y)
            ' x = 0 would divide by zero in the longitude step, and Hyp = 0 means the mean vector
            ' lies on the polar axis.
            If Hyp = 0 Or x = 0 Then
                Return Nothing
            End If
            Dim Lat = Math.Atan(z / Hyp) * 180.0 / PI
            Dim Lon = Math.Atan(y / x) * 180.0 / PI
            If Lon < 0 Then
                Lon += 180
            End If

            sb.AppendLine(String.Format("结果:lon:{0},lat:{1}", Lon, Lat))

            ClassMyLog.WriteEntry(sb.ToString())

            Return New MMapPoint(Lon, Lat)

        Catch ex As Exception
            ClassMyLog.WriteException(ex, TraceEventType.Critical, "ClassTriangulation_location")
        End Try

        Return Nothing
    End Function

    Public Sub Test()


        add(New MMapPoint(116, 40), -100)
        add(New MMapPoint(115, 39), -60)
        add(New MMapPoint(115, 40), -80)
        add(New MMapPoint(116, 39), -75)

        Dim tt = location()
        Console.WriteLine(String.Format("x:{0},y:{1}", tt.X, tt.Y))

    End Sub


End Class
