' Stand-in for the DTM vendor framework's style guide: JALDETO.GUI.eStyleGuide, CStyleGuideInfo and
' CJaldetoStyleGuideColors.
Namespace JALDETO.GUI

    ''' <summary>
    ''' The looks a control can take. The device functions test for the system-colour look under ten
    ''' names (Off, Standard, Pactware, CV35, FDT_StyleGuide, JALDETO, H, Hmi, MIDETRA_DTM, WindowsXP);
    ''' they are one value here.
    ''' </summary>
    Public Enum eStyleGuide
        JALDETO_Common = 0
        Off = 1
        Standard = Off
        Pactware = Off
        CV35 = Off
        FDT_StyleGuide = Off
        JALDETO = Off
        H = Off
        Hmi = Off
        MIDETRA_DTM = Off
        WindowsXP = Off
        A = 2
        Button_ha45701 = 3
        CV40 = 4
        CancelButtonStyle = 5
        DTMSize11 = 6
        Grid = 7
        Style_2005_PannelButtons = 8
        SG69 = 69
    End Enum

    Public Class CStyleGuideInfo

        ''' <summary>The installation's look: the framework's own, as no other is configured.</summary>
        Public Shared Function GetCurrentStyleGuide(ByVal a_AppPath As String) As eStyleGuide
            Return eStyleGuide.JALDETO_Common
        End Function

    End Class

    Public Class CJaldetoStyleGuideColors
        ''' <summary>Separator and side panels of the framework's look.</summary>
        Public Shared ReadOnly COLOR_JALDETO_NAVIGATION As Color = Color.SkyBlue
        ''' <summary>Head and control areas of containers.</summary>
        Public Shared ReadOnly COLOR_JALDETO_BACK_ORIENTATION As Color = Color.FromArgb(203, 225, 241)
    End Class

End Namespace
