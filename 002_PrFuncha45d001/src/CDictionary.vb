''' <summary>
''' Names CPassWord imports: the result code of a device transaction and the auto-retry setting.
''' </summary>
Public Class CDictionary
    Public Class io
        Public Enum eIoError
            ''' <summary>The HART response code for success.</summary>
            ALL_OK = 0
        End Enum
    End Class

    Public Enum eAutoRetry
        YES = 1
    End Enum
End Class
