''' <summary>
''' Keeps an accumulating error text for derived classes: SetError starts it with the runtime type's
''' full name, then appends each message on a new line, HasAnError reports whether the text is
''' non-empty, and ClearError empties it.
''' </summary>
Public MustInherit Class BaseErrorMessage

#Region "Members"
    Private m_sErrorMessage As String
#End Region ' Members

#Region "Constructors"
    Public Sub New()
        m_sErrorMessage = ""
    End Sub

#End Region ' Constructors

    Public ReadOnly Property ErrorMessage() As String
        Get
            Return m_sErrorMessage
        End Get
    End Property

    Public ReadOnly Property HasAnError() As Boolean
        Get
            Return m_sErrorMessage.Length <> 0
        End Get
    End Property

    Protected Sub SetError(ByVal Message As String)
        If m_sErrorMessage = "" Then
            m_sErrorMessage = "Class: " + Me.GetType().FullName
        End If
        m_sErrorMessage &= vbCrLf & Message
    End Sub

    Protected Sub ClearError()
        m_sErrorMessage = ""
    End Sub
End Class
