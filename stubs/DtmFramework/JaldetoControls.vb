' Stand-in for the DTM vendor framework's translatable controls: JALDETO.GUI.IJaldetoCtrl and
' JALDETO.GUI.Controls.CJaldetoButton / CJaldetoLabel.
Namespace JALDETO.GUI

    ''' <summary>A control the translator gives the text of its TranslatorKey.</summary>
    Public Interface IJaldetoCtrl
        Property TranslatorKey As String
        Property Caption As String
    End Interface

End Namespace

Namespace JALDETO.GUI.Controls

    ''' <summary>
    ''' A button in the framework's look, in Arial 9 unless the caller sets another font; StyleGuide and
    ''' ParentBackColorWhite select the look only.
    ''' </summary>
    Public Class CJaldetoButton
        Inherits Button
        Implements IJaldetoCtrl

        Public Sub New()
            Font = New Font("Arial", 9.0!)
        End Sub

        Public Property StyleGuide As eStyleGuide
        Public Property ParentBackColorWhite As Boolean
        Public Property TranslatorKey As String Implements IJaldetoCtrl.TranslatorKey

        Private Property Caption As String Implements IJaldetoCtrl.Caption
            Get
                Return Text
            End Get
            Set(ByVal a_value As String)
                Text = a_value
            End Set
        End Property

    End Class

    ''' <summary>A label that shows its Caption.</summary>
    Public Class CJaldetoLabel
        Inherits Label
        Implements IJaldetoCtrl

        Public Property TranslatorKey As String Implements IJaldetoCtrl.TranslatorKey

        Public Property Caption As String Implements IJaldetoCtrl.Caption
            Get
                Return Text
            End Get
            Set(ByVal a_value As String)
                Text = a_value
            End Set
        End Property

    End Class

End Namespace
