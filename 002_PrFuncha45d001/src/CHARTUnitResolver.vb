''' <summary>
''' Builds a keyed table of unit records, each holding a numeric code, a display text, a physical
''' quantity class from eUnitClass, a factor and an offset. CreateUnitTable passes each unit to
''' AddUnitValue, which fills an SUnitInformation structure and adds it to m_UnitTable keyed by the
''' code's decimal string. Because the structure is a value type, the Collection holds a boxed copy,
''' and a repeated code raises an ArgumentException from Collection.Add. The five entries are
''' pressure units whose factors equal the pascal value of one unit, with a zero offset.
''' </summary>
Public Class CHARTUnitResolver

    Private Enum eUnitClass
        euc_Length = 0
        euc_Mass = 1
        euc_Time = 2
        euc_Current = 3
        euc_Temperature = 4
        euc_Ratio = 5
        euc_Angle = 6
        euc_Frequency = 7
        euc_Voltage = 8
        euc_ElectricResistance = 9
        euc_ElectricConductance = 10
        euc_Power = 11
        euc_Energy = 12
        euc_Velocity = 13
        euc_Volume = 14
        euc_VolumetricFlow = 15
        euc_MassFlow = 16
        euc_MassDevidedByVolume = 17
        euc_Pressure = 18
        eucViscosity = 19
        euc_Concentration = 20
    End Enum

    Private Structure SUnitInformation
        Dim UnitText As String
        Dim UnitCode As Integer
        Dim UnitClass As eUnitClass
        Dim Factor As Double
        Dim Offset As Double
    End Structure

    Private m_UnitTable As New Collection

    Private Sub CreateUnitTable()
        AddUnitValue(1, "inH2O (68°F)", eUnitClass.euc_Pressure, 248.6417456, 0)
        AddUnitValue(2, "inHg (0°C)", eUnitClass.euc_Pressure, 3386.3788, 0)
        AddUnitValue(3, "ftH2O (68°F)", eUnitClass.euc_Pressure, 2983.700947, 0)
        AddUnitValue(4, "mmH2O (68°F)", eUnitClass.euc_Pressure, 9.789045102, 0)
        AddUnitValue(5, "mmHg (0°C)", eUnitClass.euc_Pressure, 133.322, 0)
    End Sub

    Private Sub AddUnitValue(ByVal a_UnitCode As Integer, _
                             ByVal a_UnitText As String, _
                             ByVal a_UnitClass As eUnitClass, _
                             ByVal a_Factor As Double, _
                             ByVal a_Offset As Double)

        Dim l_UnitInformation As SUnitInformation
        l_UnitInformation.UnitCode = a_UnitCode
        l_UnitInformation.UnitText = a_UnitText
        l_UnitInformation.UnitClass = a_UnitClass
        l_UnitInformation.Factor = a_Factor
        l_UnitInformation.Offset = a_Offset
        m_UnitTable.Add(l_UnitInformation, a_UnitCode.ToString, Nothing, Nothing)

    End Sub

    Public Sub New()

    End Sub

End Class
