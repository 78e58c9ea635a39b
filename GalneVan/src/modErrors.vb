Imports System.Text

Public Module modErrors

    ''' <summary>
    ''' Shows the fatal-error dialog, owned by the primary form when the display manager and its
    ''' form both exist, and then ends the whole process with End once the dialog closes.
    ''' </summary>
    Public Sub HandleFatalError(ex As Exception)

        Using frm As New frmFatalError
            frm.Exception = ex

            If g_objDisplayManager IsNot Nothing AndAlso g_objDisplayManager.PrimaryForm IsNot Nothing Then
                frm.ShowDialog(g_objDisplayManager.PrimaryForm)
            Else
                frm.ShowDialog()
            End If

        End Using

        End

    End Sub

    Public Sub HandleRecoverableError(ex As Exception)

        Using frm As New frmRecoverableError
            frm.Exception = ex
            ' The null-conditional passes Nothing as owner when the display manager is missing;
            ' unlike the fatal path, control returns to the caller afterward.
            frm.ShowDialog(g_objDisplayManager?.PrimaryForm)

        End Using

    End Sub

    ''' <summary>
    ''' Writes one dashed section per exception, outermost first, following the InnerException
    ''' chain; the note repeats in every section.
    ''' </summary>
    Public Function GenerateExceptionReport(ex As Exception, Optional strNote As String = Nothing) As String

        Dim sbMessage As New StringBuilder
        Dim strFaultingProcedure As String
        Dim alParams As New List(Of String)

        sbMessage.AppendLine("============================================")
        sbMessage.AppendLine("Exception report - " & Now.ToString("yyyy/MM/dd HH:mm:ss K"))

        Do

            ' The list is reused across iterations, so it must be emptied before collecting this
            ' exception's parameters.
            alParams.Clear()
            If ex.TargetSite IsNot Nothing Then
                For Each p In ex.TargetSite.GetParameters()
                    alParams.Add(p.Name & " As " & p.ParameterType.ToString)
                Next
                ' For example, Bar(x As Integer) on MyNs.Foo gives "MyNs.Foo.Bar(x As
                ' System.Int32)".
                strFaultingProcedure = ex.TargetSite.DeclaringType.FullName & "." & ex.TargetSite.Name & "(" & Join(alParams.ToArray, ", ") & ")"
            Else
                strFaultingProcedure = "Unknown"
            End If

            sbMessage.AppendLine("--------------------------------------------")
            sbMessage.AppendLine("Exception type: " & ex.GetType.Name)
            sbMessage.AppendLine("Exception message: " & ex.Message)
            If strNote IsNot Nothing Then
                sbMessage.AppendLine("Exception note: " & strNote)
            End If
            sbMessage.AppendLine("Faulting procedure: " & strFaultingProcedure)
            sbMessage.AppendLine("Call stack:")
            sbMessage.AppendLine(ex.StackTrace)

            ' The loop body runs before this test, so a Nothing ex passed in fails at the
            ' TargetSite check.
            ex = ex.InnerException

        Loop Until ex Is Nothing

        sbMessage.AppendLine("============================================")
        Return sbMessage.ToString
    End Function

End Module
