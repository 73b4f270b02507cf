' Shows an image file named by the first function argument, loaded from the application's
' Resources\PrivateImages folder, and hides the control when there is no name or the load fails.
' The constructor and UpdateDataToExternalControl both go through LoadImage.
Option Explicit On 

Imports JALDETO
Imports JALDETO.GUI

Imports MIDETRA.DTM.PrivateFunctions

Class CShowPrmBitMap
    Inherits JALDETO.GUI.CJaldetoAuxPrivateGUI

    ' ----------------------------------------------------------------------
    Public Sub New(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)
        MyBase.New(a_args, a_env)

        InitializeComponent()
        If (LoadImage(a_args(0).Value) = False) Then
        End If

    End Sub

    ' ----------------------------------------------------------------------
    Public Sub New()
        MyBase.New()

        InitializeComponent()

    End Sub

    ' ----------------------------------------------------------------------
    Private Function LoadImage(ByVal FileName As String) As Boolean
        Dim Result As Boolean = False

        If (FileName <> "") Then
            FileName = AppEnvironment.AppPath & "\Resources\PrivateImages\" & FileName
            ' Every backslash becomes "/", which GDI+ accepts on Windows and under Mono alike.
            FileName = FileName.Replace("\", "/")

            With PictureBox1
                Try
                    ' The new bitmap is assigned before the old one is disposed. If FromFile
                    ' throws, the previous image stays and the control is hidden.
                    Dim OldImage As System.Drawing.Image = .Image
                    .Image = Bitmap.FromFile(FileName)
                    If (OldImage IsNot Nothing) Then OldImage.Dispose()
                    Me.Visible = True
                    Result = True

                Catch ex As Exception
                    Me.Visible = False
                End Try
            End With

        Else
            Me.Visible = False

        End If

        ' True only when a bitmap was loaded; an empty name or a failed load returns False.
        Return (Result)

    End Function

    ' ----------------------------------------------------------------------
    Public Overrides Sub UpdateDataToExternalControl(ByVal a_args() As IFunctionArgument, ByVal a_env As IAppEnvironment)

        ' Reloads from the new first argument, replacing the image or hiding the control.
        LoadImage(a_args(0).Value)

    End Sub


End Class
