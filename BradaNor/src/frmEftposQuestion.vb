''' <summary>
''' Displays a custom question and responses to the user
''' </summary>
Friend Class frmEftposQuestion

  'Form variables
  Private m_strQuestion As String
  ''' <summary>
  ''' Response texts in display order; each is shown on the button at the same index, and any entry
  ''' past the fourth gets no button.
  ''' </summary>
  Private m_lstResponses As List(Of String)
  ''' <summary>
  ''' Stays Nothing until a button is clicked, so Response is Nothing if the dialog closes without
  ''' an answer.
  ''' </summary>
  Private m_strResponse As String
  Private m_abutResponses As Button()

  ''' <summary>
  ''' Raised before DialogResult is set, so handlers run while the form is still open.
  ''' </summary>
  Public Event QuestionAnswered(sender As Object, e As EftposQuestionResponseEventArgs)

  Friend Class EftposQuestionResponseEventArgs
    Inherits EventArgs

    Private m_strResponse As String
    Friend Sub New(ByVal strResponse As String)
      m_strResponse = strResponse
    End Sub

    Public ReadOnly Property Response As String
      Get
        Return m_strResponse
      End Get
    End Property
  End Class

  ''' <summary>
  ''' lstResponses must not be Nothing, because Load reads its Count.
  ''' </summary>
  Public Sub New(ByVal strQuestion As String, ByVal lstResponses As List(Of String))
    InitializeComponent()
    m_strQuestion = strQuestion
    m_lstResponses = lstResponses
  End Sub

  ReadOnly Property Response As String
    Get
      Return m_strResponse
    End Get
  End Property

  Private Sub frmPopupEftpos_Load(sender As Object, e As EventArgs) Handles Me.Load

    'Initialise form
    m_abutResponses = {Me.butResponse1, Me.butResponse2, Me.butResponse3, Me.butResponse4}
    Me.lblQuestion.Text = m_strQuestion

    'Determine visible buttons
    For i As Integer = 0 To m_abutResponses.Length - 1
      ' With two responses, buttons 1 and 2 show them and buttons 3 and 4 are hidden.
      If i < m_lstResponses.Count Then
        'Visible
        m_abutResponses(i).Text = m_lstResponses(i)
        m_abutResponses(i).Visible = True
      Else
        'Hidden
        m_abutResponses(i).Visible = False
      End If
    Next

  End Sub

  ''' <summary>
  ''' The clicked button's caption becomes the response, so two identical response texts can't be
  ''' told apart.
  ''' </summary>
  Private Sub butResponse_Click(sender As Object, e As EventArgs) Handles butResponse1.Click, butResponse2.Click, butResponse3.Click, butResponse4.Click

    'Determine response
    m_strResponse = CType(sender, Button).Text

    'Raise event + close dialog
    RaiseEvent QuestionAnswered(Me, New EftposQuestionResponseEventArgs(m_strResponse))
    ' Setting DialogResult closes a form shown with ShowDialog.
    Me.DialogResult = Windows.Forms.DialogResult.OK

  End Sub


End Class
