Imports Valtatia.Logging

Public Class frmPopupTextEditor
  ''' <summary>
  ''' Gets or sets the value inside the text box
  ''' </summary>
  Public Property Value() As String
    Get
      Return Me.txtText.Text
    End Get
    Set(ByVal value As String)
      Me.txtText.Text = value
    End Set
  End Property

  ''' <summary>
  ''' Handles the loading of the form
  ''' </summary>
  ''' <param name="sender">The sender of the event</param>
  ''' <param name="e">The event arguments</param>
  Private Sub frmPopupTextEditor_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
    Call g_objDisplayManager.CheckFormBounds(Me)

    ' Set first selected textbox
    With Me.atmManager
      ' txtText is the only enrolled textbox, so it is the one the on-screen keyboard types into.
      .EnrolledTextboxes.AddRange(New TextBox() {Me.txtText})
      .ActiveTextbox = Me.txtText
    End With
  End Sub

  ''' <summary>
  ''' When the cursor has reached the end of the Textbox chain, accept the value
  ''' </summary>
  ''' <param name="sender">The sender of the event</param>
  ''' <param name="e">The event arguments</param>
  Private Sub atmManager_EnterChainEndReached(ByVal sender As Object, ByVal e As System.EventArgs) Handles atmManager.EnterChainEndReached
    ' butAccept has DialogResult OK, so this click closes the dialog with OK, the same as pressing
    ' Accept.
    butAccept.PerformClick()
  End Sub


End Class
