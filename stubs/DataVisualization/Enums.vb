' Stand-in for System.Windows.Forms.DataVisualization: the enums of the chart, holding only the
' members Pelnera's FormOilReport and FormMutiReport name, with the values the framework gives them.
Namespace System.Windows.Forms.DataVisualization.Charting

    Public Enum AntiAliasingStyles
        None = 0
    End Enum

    Public Enum GradientStyle
        DiagonalRight = 5
    End Enum

    Public Enum ChartDashStyle
        Dash = 1
        DashDot = 2
    End Enum

    Public Enum AxisType
        Primary = 0
        Secondary = 1
    End Enum

    Public Enum DateTimeIntervalType
        Auto = 0
        Days = 5
        Hours = 6
        NotSet = 10
    End Enum

    Public Enum ScrollBarButtonStyles
        All = 3
    End Enum

    Public Enum IntervalAutoMode
        VariableCount = 1
    End Enum

    Public Enum ChartValueType
        [Double] = 1
        [Single] = 2
        Int32 = 3
        DateTime = 8
    End Enum

    Public Enum SeriesChartType
        FastLine = 6
        Column = 10
    End Enum

    Public Enum ScrollType
        SmallDecrement = 0
        SmallIncrement = 1
        LargeDecrement = 2
        LargeIncrement = 3
    End Enum

End Namespace
