' Shows an image from the first function argument and, when a second argument exists, its text in
' a label. UpdateGUI does all the work; it runs from the argument constructor and again whenever
' the base raises UpdateDataToExternalControlFinished.
Option Explicit On 

Imports JALDETO
Imports JALDETO.GUI

Imports MIDETRA.DTM.PrivateFunctions

Imports System.Windows.Forms


Class CShowPrmBitMapAndText
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

    ' ----------------------------------------------------------------------
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()

        ' Both children take the control's background colour so they blend with it.
        Me.PictureBox1.BackColor = Me.BackColor
        Me.Label1.BackColor = Me.BackColor

        UpdateGUI()

    End Sub

    ' ----------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ' ----------------------------------------------------------------------
    Private Sub UpdateGUI()

        ' Without arguments the whole control is hidden and nothing else is updated.
        If (IsNothing(FunctionArguments)) Then
            Me.Visible = False
            Exit Sub
        End If
        
        Dim FileName As String = FunctionArguments(0).Value

        With PictureBox1
            Try
                ' The picture is hidden first and shown only after a successful load. An empty
                ' name or a failed load therefore leaves it hidden, while the previous image stays
                ' assigned.
                .Visible = False
                If (FileName <> "") Then
                    FileName = AppEnvironment.AppPath & "\Resources\PrivateImages\" & FileName
                    FileName = FileName.Replace("\", "/")

                    Dim OldImage As System.Drawing.Image = .Image
                    .Image = Bitmap.FromFile(FileName)
                    If (OldImage IsNot Nothing) Then OldImage.Dispose()
                    .Visible = True

                End If

            Catch ex As Exception
                .Visible = False
            End Try
        End With

        If (FunctionArguments.Length > 1) Then
            Label1.Text = FunctionArguments(1).Value
            Label1.Visible = True

        Else
            ' With only the image argument, the label is hidden and the picture is docked to fill
            ' the control.
            Label1.Visible = False
            PictureBox1.Dock = DockStyle.Fill

        End If

        If (PictureBox1.Visible = False) Then

        End If

    End Sub

    ' ----------------------------------------------------------------------
    Private Sub DataToExternalControlUpdated() Handles MyBase.UpdateDataToExternalControlFinished

        UpdateGUI()

    End Sub

End Class
