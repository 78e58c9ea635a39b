''' <summary>
''' Event-argument classes carry data to handlers: either a message text, or a question together
''' with its possible responses.
''' </summary>
Friend Class MessageUpdatedEventArgs
	Inherits EventArgs

	Private m_strMessage As String

	Friend Sub New(strMessage As String)
		m_strMessage = strMessage
	End Sub

    Public ReadOnly Property Message As String
        Get
            Return m_strMessage
        End Get
    End Property
End Class

Friend Class QuestionAskedEventArgs
	Inherits EventArgs

	Private m_strQuestion As String
	Private m_lstResponses As New List(Of String)

	''' <summary>
	''' Any number of responses may follow the question. Passing none leaves the list empty.
	''' </summary>
	Friend Sub New(strQuestion As String, ByVal ParamArray astrResponses() As String)
		m_strQuestion = strQuestion
		m_lstResponses.AddRange(astrResponses)
	End Sub

    Public ReadOnly Property Question As String
        Get
            Return m_strQuestion
        End Get
    End Property

    ''' <summary>
    ''' Returns the stored list itself, so callers can add or remove responses after construction.
    ''' </summary>
    Public ReadOnly Property Responses As List(Of String)
        Get
            Return m_lstResponses
        End Get
    End Property
End Class
