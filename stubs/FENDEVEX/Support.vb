' Replacement for the maker's FENDEVEXExceptionHandler library, and a stand-in for the licence key
' component (CDkey, CryptoX). The key component refuses every key: Status never answers CDOkay.
Namespace FENDEVEXExceptionHandler
    Public Class HandledExceptionManager
        ''' <summary>Shows the message with the exception's text.</summary>
        Public Shared Sub ShowDialog(ByVal Message As String, ByVal Cause As String, ByVal Action As String, ByVal ex As Exception)
            MsgBox(Message & vbNewLine & ex.ToString, MsgBoxStyle.Critical, "Error")
        End Sub
    End Class
End Namespace

''' <summary>Stand-in for the licence key checker: no key is ever valid here.</summary>
Public Class CDkey
    Public Enum CDStatus
        CDOkay = 0
        CDExpired = 1
        CDInvalid = 2
    End Enum

    Public Property Modulus As Integer

    Public Function Status(ByVal Company As String, ByVal Serial As String, ByVal Expiration As Date, ByVal Seed As String) As CDStatus
        Return CDStatus.CDInvalid
    End Function
End Class

''' <summary>Stand-in for the key component's cipher; nothing calls a member of it.</summary>
Public Class CryptoX
End Class
