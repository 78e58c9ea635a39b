' Stores outgoing email in database queue tables instead of sending it. Each call opens its own
' connection, writes one DbPcsEmailQueue row and returns that row's EmailQueueID. The MailMessage
' overload also writes one DbPcsEmailQueueAttachment row per attachment, linked by the parent's
' ID, with the attachment bytes read into memory by ReadEntrieStream. The string overload stores
' the recipient text as given.
Imports System.Net.Mail

Public Class EmailManager

#Region "Variables"

#End Region

#Region "Constructors"

    Public Sub New()

    End Sub

#End Region

#Region "Shared Functions"

    Public Shared Function QueueEmailForSend(ByVal mmMessage As MailMessage) As Guid
        Dim dbQueueRow As New DbPcsEmailQueue
        Using db As New SqlClient.SqlConnection(g_strConnectionString)
            db.Open()
            dbQueueRow.EmailQueueFrom = mmMessage.From.ToString
            ' Recipients are joined by semicolons into one text field.
            dbQueueRow.EmailQueueTo = String.Join(";", mmMessage.To)
            dbQueueRow.EmailQueueSubject = mmMessage.Subject
            dbQueueRow.EmailQueueBody = mmMessage.Body
            dbQueueRow.EmailQueueSubmitedUtc = Date.UtcNow
            ' Held false while attachment rows are still being written, so the row only turns
            ' ready after all of them are stored.
            dbQueueRow.EmailQueueReadyToSend = (mmMessage.Attachments.Count = 0)
            dbQueueRow.EmailQueueSendTries = 0
            ' Saved before the attachments, whose rows take their EmailQueueID from it.
            dbQueueRow.Save(db, Nothing)
            If mmMessage.Attachments.Count > 0 Then
                For Each attAttachment As System.Net.Mail.Attachment In mmMessage.Attachments
                    Dim dbQueueNewAttachement As New DbPcsEmailQueueAttachment
                    dbQueueNewAttachement.EmailQueueID = dbQueueRow.EmailQueueID
                    dbQueueNewAttachement.EmailQueueAttachmentContentID = attAttachment.ContentId
                    dbQueueNewAttachement.EmailQueueAttachmentFileName = attAttachment.Name
                    dbQueueNewAttachement.EmailQueueAttachmentMimeType = attAttachment.ContentType.ToString
                    dbQueueNewAttachement.EmailQueueAttachmentContent = ReadEntrieStream(attAttachment.ContentStream)
                    dbQueueNewAttachement.Save(db, Nothing)
                Next
                dbQueueRow.EmailQueueReadyToSend = True
                dbQueueRow.Save(db, Nothing)
            End If
            db.Close()
        End Using
        Return dbQueueRow.EmailQueueID
    End Function

    Public Shared Function QueueEmailForSend(ByVal strFrom As String, ByVal strTo As String, ByVal strSubject As String, ByVal strBody As String) As Guid
        Dim dbQueueRow As New DbPcsEmailQueue
        Using db As New SqlClient.SqlConnection(g_strConnectionString)
            db.Open()
            dbQueueRow.EmailQueueFrom = strFrom
            dbQueueRow.EmailQueueTo = strTo
            dbQueueRow.EmailQueueSubject = strSubject
            dbQueueRow.EmailQueueBody = strBody
            dbQueueRow.EmailQueueSubmitedUtc = Date.UtcNow
            ' There are no attachments here, so the row is ready from its first and only save.
            dbQueueRow.EmailQueueReadyToSend = True
            dbQueueRow.EmailQueueSendTries = 0
            dbQueueRow.Save(db, Nothing)
            db.Close()
        End Using
        Return dbQueueRow.EmailQueueID
    End Function

    Private Shared Function ReadEntrieStream(ByVal sStream As IO.Stream) As Byte()
        Using msBuffer As New IO.MemoryStream
            ' CopyTo reads from the stream's current position, so bytes before that position are
            ' not captured.
            sStream.CopyTo(msBuffer)
            Return msBuffer.ToArray
        End Using

    End Function

#End Region

End Class
