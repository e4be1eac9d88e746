''' <summary>
''' A list item of the editors: the shortened text shown and the record ID behind it.
''' </summary>
Public Class clsRecurringEvent

    Private mstrEventDesc As String
    Private mstrEventID As String

    Public Sub New(ByVal strDesc As String, ByVal strID As String)
        mstrEventDesc = strDesc
        mstrEventID = strID
    End Sub

    Public ReadOnly Property EventDesc() As String
        Get
            Return mstrEventDesc
        End Get
    End Property

    Public ReadOnly Property EventID() As String
        Get
            Return mstrEventID
        End Get
    End Property

End Class
