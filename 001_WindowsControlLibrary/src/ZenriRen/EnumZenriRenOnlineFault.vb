Namespace ZenriRen
''' <summary>
''' 项目控制的枚举
''' </summary>
''' <remarks></remarks>
Public Enum EnumZenriRenOnlineFault As Byte
    ''' <summary>
    ''' (总装厂)次方-机组库存30元
    ''' </summary>
    ''' <remarks></remarks>
    总装厂压车_机组库存因素 = 0
    总装厂压车_机组质量因素 = 1
    总装厂压车_车辆因素 = 2
    ''' <summary>
    ''' (总装厂)次方-人为因素60元
    ''' </summary>
    ''' <remarks></remarks>
    总装厂压车_人为因素 = 3
    总装厂压车_政府政策因素 = 4
    总装厂压车_天气因素 = 5

    ''' <summary>
    ''' (叶片厂)次方-叶片库存30元
    ''' </summary>
    ''' <remarks></remarks>
    叶片厂压车_叶片库存因素 = 6
    叶片厂压车_叶片质量因素 = 7
    叶片厂压车_车辆因素 = 8
    ''' <summary>
    ''' (叶片厂)次方-人为因素60元
    ''' </summary>
    ''' <remarks></remarks>
    叶片厂压车_人为因素 = 9
    叶片厂压车_政府政策因素 = 10
    叶片厂压车_天气因素 = 11

    ''' <summary>
    ''' (现场)次方-道路因素60元
    ''' </summary>
    ''' <remarks></remarks>
    现场压车_道路因素 = 12
    现场压车_车辆因素 = 13
    现场压车_机组因素 = 14
    ''' <summary>
    ''' (现场)次方-人为因素60元
    ''' </summary>
    ''' <remarks></remarks>
    现场压车_人为因素 = 15
    现场压车_业主因素 = 16
    现场压车_吊装方因素 = 17
    现场压车_政府政策因素 = 18
    现场压车_天气因素 = 19

    ''' <summary>
    ''' (在途)次方-道路因素90元
    ''' </summary>
    ''' <remarks></remarks>
    在途_道路因素 = 20
    在途_车辆因素 = 21
    ''' <summary>
    ''' (在途)次方-机组因素300元
    ''' </summary>
    ''' <remarks></remarks>
    在途_机组因素 = 22
    在途_人为因素 = 23
    在途_政府政策因素 = 24
    在途_天气因素 = 25
    其他因素 = 26

End Enum
End Namespace
