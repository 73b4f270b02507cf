''' <summary>
''' Provides shared factory functions, one per device function. Each passes the caller's argument
''' array and application environment unchanged to the constructor of a matching view class, and
''' returns the new object typed as IExternGUIControl. The class holds no state, so every call
''' creates a fresh instance, and the caller owns what is returned.
''' </summary>
Public Class CMethods
  Public Shared Function InstallationSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CMethodPlug As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' Installation setup is served by CMethodInstallationSetup.
    new_CMethodPlug = New CMethodInstallationSetup(a_args, a_env)
    Return new_CMethodPlug
  End Function
  '**********************************************************************************
  Public Shared Function MethodPasswords(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CMethodPlug As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' The password function is served by CPassWord.
    new_CMethodPlug = New CPassWord(a_args, a_env)
    Return new_CMethodPlug
  End Function
  '**********************************************************************************
  Public Shared Function CompleteSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CCompleteSetup As IKS.DTM.PrivateFunctions.IExternGUIControl
      ' The complete setup view is CCompleteSetup.
      new_CCompleteSetup = New CCompleteSetup(a_args, a_env)
    Return new_CCompleteSetup
  End Function
  '**********************************************************************************
  Public Shared Function CurrentOutputSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CCurrentOutput As IKS.DTM.PrivateFunctions.IExternGUIControl
    new_CCurrentOutput = New CMethodCurrentOutputSetup(a_args, a_env)
    Return new_CCurrentOutput
  End Function
  '**********************************************************************************
  Public Shared Function CurrentOutputSimulation(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CCurrentOutput As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' Current simulation is served by CCurrentSimulation, a different class from the current
    ' output setup above.
    new_CCurrentOutput = New CCurrentSimulation(a_args, a_env)
    Return new_CCurrentOutput
  End Function
  '**********************************************************************************
  Public Shared Function EmptySpectrumSetup_2(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CEmptySpectrum As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' This factory builds CMethodEmptySpectrumSetup_2.
    new_CEmptySpectrum = New CMethodEmptySpectrumSetup_2(a_args, a_env)
    Return new_CEmptySpectrum
  End Function
  '**********************************************************************************
  Public Shared Function EmptySpectrumUpDownload(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                            ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                            As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CEmptySpectrum As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' Upload and download of the empty spectrum go through CUpDownEmptySpectrum, separate from its
    ' setup view.
    new_CEmptySpectrum = New CUpDownEmptySpectrum(a_args, a_env)
    Return new_CEmptySpectrum
  End Function

  '**********************************************************************************
  Public Shared Function ExportImport_3(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CExportImport As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' Export and import are served by CExportImport_3.
    new_CExportImport = New CExportImport_3(a_args, a_env)
    Return new_CExportImport
  End Function
  '**********************************************************************************
  Public Shared Function ConversionSetup(ByVal a_args() As IKS.DTM.PrivateFunctions.IFunctionArgument, _
                                 ByVal a_env As IKS.DTM.PrivateFunctions.IAppEnvironment) _
                                 As IKS.DTM.PrivateFunctions.IExternGUIControl
    Dim new_CCurrentOutput As IKS.DTM.PrivateFunctions.IExternGUIControl
    ' Despite the variable name, this returns a CMethodConversionSetup, not a current output view.
    new_CCurrentOutput = New CMethodConversionSetup(a_args, a_env)
    Return new_CCurrentOutput
  End Function

End Class
