' Writes changes to one row of the PosProductMenu table, found by its ProductMenuGuid, through
' five Update overloads that share one shape: build an UPDATE statement, bind parameters on a
' SqlCommand over the caller's connection, run it with ExecuteNonQuery, and report failures
' through a TraceObject. Two overloads take every column as separate arguments and turn Nothing or
' valueless nullables into DBNull. Two copy the columns from a clsDrPosProductMenu row. One builds
' its SET list from the SqlParameter objects it is handed. None of them opens, closes, commits or
' rolls back anything, so the connection must already be open and any transaction is finished by
' the caller.
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports Microsoft.VisualBasic

Partial Public NotInheritable Class clsDbPosProductMenu


#Region " Methods "

   ''' <summary>
   ''' Overwrites every non-key column of the row whose ProductMenuGuid matches, taking each value
   ''' from a separate argument. A nullable argument without a value, or a Nothing image or font,
   ''' writes NULL; for example decProductMenuFontSize = Nothing sets ProductMenuFontSize to NULL.
   ''' The row count from ExecuteNonQuery is dropped, so a guid that matches no row finishes without
   ''' any error. The key appears only in the WHERE clause, so the guid itself is never changed.
   ''' </summary>
   Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                         ByVal guidProductMenuGuid As Guid, _
                         ByVal guidProductMenuParentGuid As Guid?, _
                         ByVal intProductMenuPage As Int32, _
                         ByVal intProductMenuXPos As Int32, _
                         ByVal intProductMenuYPos As Int32, _
                         ByVal intProductMenuWidth As Int32, _
                         ByVal intProductMenuHeight As Int32, _
                         ByVal strProductMenuText As String, _
                         ByVal abytProductMenuImage() As Byte, _
                         ByVal strProductMenuProductCode As String, _
                         ByVal strProductMenuFont As String, _
                         ByVal decProductMenuFontSize As Decimal?, _
                         ByVal intProductMenuFontStyle As Int32?, _
                         ByVal intProductMenuFontAlignment As Int32?, _
                         ByVal intProductMenuFontColor As Int32?, _
                         ByVal intProductMenuFontOutlineColor As Int32?, _
                         ByVal decProductMenuOutlineSize As Decimal?, _
                         ByVal intProductMenuBackgroundColor As Int32?)

      ' The TraceObject is created before any other work and disposed by Using when the method
      ' ends, whether it returns or throws, so it brackets the whole call; both Catch blocks hand
      ' it the exception before rethrowing.
      Using objPerformance As New TraceObject

         Dim strSql As String

         ' Building the SQL, binding and executing all sit inside this Try, so any failure among
         ' them reaches the Catch blocks below.
         Try

            ' ******************************************************************************
            '  Update record in table "PosProductMenu"
            ' ******************************************************************************
            strSql = "UPDATE [PosProductMenu] SET" & _
               " [ProductMenuParentGuid] = @ProductMenuParentGuid" & _
               ", [ProductMenuPage] = @ProductMenuPage" & _
               ", [ProductMenuXPos] = @ProductMenuXPos" & _
               ", [ProductMenuYPos] = @ProductMenuYPos" & _
               ", [ProductMenuWidth] = @ProductMenuWidth" & _
               ", [ProductMenuHeight] = @ProductMenuHeight" & _
               ", [ProductMenuText] = @ProductMenuText" & _
               ", [ProductMenuImage] = @ProductMenuImage" & _
               ", [ProductMenuProductCode] = @ProductMenuProductCode" & _
               ", [ProductMenuFont] = @ProductMenuFont" & _
               ", [ProductMenuFontSize] = @ProductMenuFontSize" & _
               ", [ProductMenuFontStyle] = @ProductMenuFontStyle" & _
               ", [ProductMenuFontAlignment] = @ProductMenuFontAlignment" & _
               ", [ProductMenuFontColor] = @ProductMenuFontColor" & _
               ", [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor" & _
               ", [ProductMenuOutlineSize] = @ProductMenuOutlineSize" & _
               ", [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor" & _
               " WHERE [ProductMenuGuid] = @ProductMenuGuid"


            ' Create SQL command object
            Using scCmd As New SqlCommand(strSql, _
                                          scConnection)

               ' The timeout is in seconds; 60 doubles the SqlCommand default of 30, and a timeout
               ' surfaces as a SqlException that the general Catch wraps like any other failure.
               scCmd.CommandTimeout = 60


               ' Add fields to SQL command object
               scCmd.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
               ' A Guid? without a value must be turned into DBNull explicitly. SqlClient binds
               ' these parameters by name, so the order of the Add calls need not follow the SET
               ' list.
               If Not guidProductMenuParentGuid.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = DBNull.Value
               Else
                  ' With a value, boxing the Nullable yields a plain boxed Guid, so the parameter
                  ' carries the guid itself.
                  scCmd.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuParentGuid
               End If
               scCmd.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = intProductMenuPage
               scCmd.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = intProductMenuXPos
               scCmd.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = intProductMenuYPos
               scCmd.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = intProductMenuWidth
               scCmd.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = intProductMenuHeight
               ' There is no Nothing check here, unlike the font below; the string is bound as
               ' given, and with no Size set SqlClient takes the parameter size from the string's
               ' length.
               scCmd.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = strProductMenuText
               ' Only Nothing clears the column; an empty array is not Nothing and is written as a
               ' zero-length value.
               If abytProductMenuImage Is Nothing Then
                  scCmd.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = abytProductMenuImage
               End If
               ' The product code is bound as given, like the menu text, with no Nothing-to-DBNull
               ' step.
               scCmd.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = strProductMenuProductCode
               ' Of the string arguments, only the font is mapped to NULL when it is Nothing.
               If strProductMenuFont Is Nothing Then
                  scCmd.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = strProductMenuFont
               End If
               ' Every numeric nullable from here on follows the same rule: HasValue False writes
               ' NULL, otherwise the value is written, so a font size of 12.5 is sent as Decimal
               ' 12.5.
               If Not decProductMenuFontSize.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = decProductMenuFontSize
               End If
               If Not intProductMenuFontStyle.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = intProductMenuFontStyle
               End If
               If Not intProductMenuFontAlignment.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = intProductMenuFontAlignment
               End If
               If Not intProductMenuFontColor.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = intProductMenuFontColor
               End If
               If Not intProductMenuFontOutlineColor.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = intProductMenuFontOutlineColor
               End If
               ' The outline size is bound as Decimal like the font size, so a fractional value
               ' such as 1.5 is kept rather than rounded to an integer.
               If Not decProductMenuOutlineSize.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = decProductMenuOutlineSize
               End If
               If Not intProductMenuBackgroundColor.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = intProductMenuBackgroundColor
               End If


               ' Execute Sql command
               scCmd.ExecuteNonQuery()

            End Using

         Catch exThread As Threading.ThreadAbortException
            ' A thread abort is logged and rethrown as itself rather than wrapped, so callers
            ' still see the abort exception and not an ApplicationException.
            objPerformance.Exception(exThread)
            Throw

         Catch ex As Exception
            ' Every other exception is logged first, including a SqlException from the server and
            ' the name check in the parameter overload.
            objPerformance.Exception(ex)
            ' The wrapper puts the method and table name in front of the original message and
            ' keeps the original as InnerException, so callers can still inspect a SqlException.
            Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Runs the same full UPDATE as the argument overload, but every value, the key included, is
   ''' read from drRow by the class's FieldName members. Values are bound unchanged with no DBNull
   ''' mapping, so how NULL columns are written depends only on what the row's indexer returns.
   ''' </summary>
   Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
              ByVal drRow As clsDbPosProductMenu.clsDrPosProductMenu)

      ' As in the other overloads, this object spans the whole call and receives any exception
      ' before it is rethrown.
      Using objPerformance As New TraceObject

         Dim strSql As String

         ' Failures from building, binding or executing all fall into the Catch blocks at the end.
         Try

            ' ******************************************************************************
            '  Update record in table "PosProductMenu"
            ' ******************************************************************************
            strSql = "UPDATE [PosProductMenu] SET" & _
               " [ProductMenuParentGuid] = @ProductMenuParentGuid" & _
               ", [ProductMenuPage] = @ProductMenuPage" & _
               ", [ProductMenuXPos] = @ProductMenuXPos" & _
               ", [ProductMenuYPos] = @ProductMenuYPos" & _
               ", [ProductMenuWidth] = @ProductMenuWidth" & _
               ", [ProductMenuHeight] = @ProductMenuHeight" & _
               ", [ProductMenuText] = @ProductMenuText" & _
               ", [ProductMenuImage] = @ProductMenuImage" & _
               ", [ProductMenuProductCode] = @ProductMenuProductCode" & _
               ", [ProductMenuFont] = @ProductMenuFont" & _
               ", [ProductMenuFontSize] = @ProductMenuFontSize" & _
               ", [ProductMenuFontStyle] = @ProductMenuFontStyle" & _
               ", [ProductMenuFontAlignment] = @ProductMenuFontAlignment" & _
               ", [ProductMenuFontColor] = @ProductMenuFontColor" & _
               ", [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor" & _
               ", [ProductMenuOutlineSize] = @ProductMenuOutlineSize" & _
               ", [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor" & _
               " WHERE [ProductMenuGuid] = @ProductMenuGuid"


            ' Create SQL command object
            Using scCmd As New SqlCommand(strSql, _
                                          scConnection)

               ' Same 60-second limit as every overload in this class.
               scCmd.CommandTimeout = 60


               ' Add fields to SQL command object
               scCmd.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuGuid)
               ' There is no HasValue branch here; whatever object the row yields for the parent
               ' guid is bound directly.
               scCmd.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuParentGuid)
               scCmd.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = drRow(FieldNameProductMenuPage)
               scCmd.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuXPos)
               scCmd.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuYPos)
               scCmd.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = drRow(FieldNameProductMenuWidth)
               scCmd.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = drRow(FieldNameProductMenuHeight)
               scCmd.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = drRow(FieldNameProductMenuText)
               ' The image is also bound straight from the row, with no Nothing check of its own.
               scCmd.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = drRow(FieldNameProductMenuImage)
               scCmd.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuProductCode)
               scCmd.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuFont)
               scCmd.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuFontSize)
               scCmd.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontStyle)
               scCmd.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontAlignment)
               scCmd.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontColor)
               scCmd.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontOutlineColor)
               scCmd.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuOutlineSize)
               scCmd.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuBackgroundColor)


               ' Execute Sql command
               scCmd.ExecuteNonQuery()

            End Using

         Catch exThread As Threading.ThreadAbortException
            ' A thread abort passes through unwrapped, after being logged.
            objPerformance.Exception(exThread)
            Throw

         Catch ex As Exception
            ' Other failures are logged and then wrapped with the same message prefix the other
            ' overloads use.
            objPerformance.Exception(ex)
            Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                        ByVal guidProductMenuGuid As Guid, _
                        ByVal ParamArray aspParams() As SqlParameter)

      ' Brackets the whole call, including the name check, so a rejected parameter name is
      ' recorded too.
      Using objPerformance As New TraceObject

         Dim strSql As String
         ' Holds one "[Column] = @Column" fragment per parameter, in the order the parameters were
         ' passed.
         Dim strFields As New List(Of String)

         Try
            ' Every name is checked before any SQL is built, and the first one without a leading
            ' '@' stops the call. With an empty array the loop adds nothing, the SET list comes
            ' out empty, and the server rejects the statement when it runs, which surfaces as the
            ' wrapped ApplicationException.
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  ' This is thrown inside the Try, so the general Catch wraps it a second time;
                  ' for a parameter named ProductMenuPage the caller sees
                  ' "clsDbPosProductMenu.Update: Error updating record in table "PosProductMenu":
                  ' Parameter name missing leading '@'. Parameter: ProductMenuPage".
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' TrimStart removes every leading '@', not just one. With @ProductMenuPage and
               ' @ProductMenuText the joined statement becomes "UPDATE [PosProductMenu] SET
               ' [ProductMenuPage] = @ProductMenuPage, [ProductMenuText] = @ProductMenuText WHERE
               ' [ProductMenuGuid] = @ProductMenuGuid".
               strFields.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
            Next

            ' ******************************************************************************
            '  Update record in table "PosProductMenu"
            ' ******************************************************************************
            strSql = "UPDATE [PosProductMenu] SET " & String.Join(", ", strFields.ToArray) & _
               " WHERE [ProductMenuGuid] = @ProductMenuGuid"


            ' Create SQL command object
            Using scCmd As New SqlCommand(strSql, _
                                          scConnection)

               ' The timeout matches the fixed-column overloads.
               scCmd.CommandTimeout = 60


               ' Add fields to SQL command object
               scCmd.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
               ' The caller's own SqlParameter objects are attached with whatever type, size and
               ' value the caller gave them. SqlClient lets a parameter belong to only one
               ' collection, so the same objects cannot be passed to a later call unless they are
               ' first removed from this one.
               scCmd.Parameters.AddRange(aspParams)


               ' Execute Sql command
               scCmd.ExecuteNonQuery()

            End Using

         Catch exThread As Threading.ThreadAbortException
            ' A thread abort is logged and passed on unchanged.
            objPerformance.Exception(exThread)
            Throw

         Catch ex As Exception
            ' This branch also catches the missing-'@' exception thrown above.
            objPerformance.Exception(ex)
            ' The wrapper keeps the original exception as InnerException, so a SqlException or the
            ' name-check exception can still be examined.
            Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Does the same as the first argument overload, but the command is created inside
   ''' stTransaction, so the change commits or rolls back with the caller's other work. SqlClient
   ''' refuses a command on a connection with an open local transaction unless the command carries
   ''' that transaction, so while one is open only these transaction overloads can be used. The
   ''' transaction must belong to scConnection.
   ''' </summary>
   Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
                         ByVal stTransaction As SqlTransaction, _
                         ByVal guidProductMenuGuid As Guid, _
                         ByVal guidProductMenuParentGuid As Guid?, _
                         ByVal intProductMenuPage As Int32, _
                         ByVal intProductMenuXPos As Int32, _
                         ByVal intProductMenuYPos As Int32, _
                         ByVal intProductMenuWidth As Int32, _
                         ByVal intProductMenuHeight As Int32, _
                         ByVal strProductMenuText As String, _
                         ByVal abytProductMenuImage() As Byte, _
                         ByVal strProductMenuProductCode As String, _
                         ByVal strProductMenuFont As String, _
                         ByVal decProductMenuFontSize As Decimal?, _
                         ByVal intProductMenuFontStyle As Int32?, _
                         ByVal intProductMenuFontAlignment As Int32?, _
                         ByVal intProductMenuFontColor As Int32?, _
                         ByVal intProductMenuFontOutlineColor As Int32?, _
                         ByVal decProductMenuOutlineSize As Decimal?, _
                         ByVal intProductMenuBackgroundColor As Int32?)

      ' As in the other overloads, the TraceObject spans the whole call and receives any exception
      ' before it is rethrown.
      Using objPerformance As New TraceObject

         Dim strSql As String

         ' A failure here leaves the transaction open; rolling it back is up to the caller.
         Try

            ' ******************************************************************************
            '  Update record in table "PosProductMenu"
            ' ******************************************************************************
            strSql = "UPDATE [PosProductMenu] SET" & _
               " [ProductMenuParentGuid] = @ProductMenuParentGuid" & _
               ", [ProductMenuPage] = @ProductMenuPage" & _
               ", [ProductMenuXPos] = @ProductMenuXPos" & _
               ", [ProductMenuYPos] = @ProductMenuYPos" & _
               ", [ProductMenuWidth] = @ProductMenuWidth" & _
               ", [ProductMenuHeight] = @ProductMenuHeight" & _
               ", [ProductMenuText] = @ProductMenuText" & _
               ", [ProductMenuImage] = @ProductMenuImage" & _
               ", [ProductMenuProductCode] = @ProductMenuProductCode" & _
               ", [ProductMenuFont] = @ProductMenuFont" & _
               ", [ProductMenuFontSize] = @ProductMenuFontSize" & _
               ", [ProductMenuFontStyle] = @ProductMenuFontStyle" & _
               ", [ProductMenuFontAlignment] = @ProductMenuFontAlignment" & _
               ", [ProductMenuFontColor] = @ProductMenuFontColor" & _
               ", [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor" & _
               ", [ProductMenuOutlineSize] = @ProductMenuOutlineSize" & _
               ", [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor" & _
               " WHERE [ProductMenuGuid] = @ProductMenuGuid"


            ' Create SQL command object
            Using scCmd As New SqlCommand(strSql, _
                                          scConnection, stTransaction)

               ' The timeout is the same 60 seconds, and it applies to this single statement, not
               ' to the whole transaction.
               scCmd.CommandTimeout = 60


               ' Add fields to SQL command object
               scCmd.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuGuid
               ' The NULL mapping matches the non-transaction argument overload exactly, so both
               ' write the same values for the same arguments.
               If Not guidProductMenuParentGuid.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = guidProductMenuParentGuid
               End If
               scCmd.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = intProductMenuPage
               scCmd.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = intProductMenuXPos
               scCmd.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = intProductMenuYPos
               scCmd.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = intProductMenuWidth
               scCmd.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = intProductMenuHeight
               scCmd.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = strProductMenuText
               ' A Nothing image writes NULL, while an empty array writes a zero-length value.
               If abytProductMenuImage Is Nothing Then
                  scCmd.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = abytProductMenuImage
               End If
               scCmd.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = strProductMenuProductCode
               ' The font is again the only string argument mapped to NULL; the text and product
               ' code are bound as given.
               If strProductMenuFont Is Nothing Then
                  scCmd.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = strProductMenuFont
               End If
               If Not decProductMenuFontSize.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = decProductMenuFontSize
               End If
               If Not intProductMenuFontStyle.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = intProductMenuFontStyle
               End If
               If Not intProductMenuFontAlignment.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = intProductMenuFontAlignment
               End If
               If Not intProductMenuFontColor.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = intProductMenuFontColor
               End If
               If Not intProductMenuFontOutlineColor.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = intProductMenuFontOutlineColor
               End If
               If Not decProductMenuOutlineSize.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = decProductMenuOutlineSize
               End If
               If Not intProductMenuBackgroundColor.HasValue Then
                  scCmd.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = DBNull.Value
               Else
                  scCmd.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = intProductMenuBackgroundColor
               End If


               ' Execute Sql command
               scCmd.ExecuteNonQuery()

            End Using

         Catch exThread As Threading.ThreadAbortException
            ' A thread abort is logged and rethrown unchanged.
            objPerformance.Exception(exThread)
            Throw

         Catch ex As Exception
            ' The exception is logged before it is wrapped.
            objPerformance.Exception(ex)
            ' The ApplicationException carries the same message prefix as the non-transaction
            ' overloads, so callers cannot tell from the message which overload failed.
            Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

   ''' <summary>
   ''' Copies all columns from drRow like the row overload above, but enlists the command in
   ''' stTransaction, which must belong to scConnection. Commit and rollback stay with the caller.
   ''' </summary>
   Friend Shared Sub Update(ByVal scConnection As SqlConnection, _
              ByVal stTransaction As SqlTransaction, _
              ByVal drRow As clsDbPosProductMenu.clsDrPosProductMenu)

      ' As elsewhere, this object spans the whole call and receives any exception before it is
      ' rethrown.
      Using objPerformance As New TraceObject

         Dim strSql As String

         ' Any failure exits through the Catch blocks below, and the transaction is left for the
         ' caller to resolve.
         Try

            ' ******************************************************************************
            '  Update record in table "PosProductMenu"
            ' ******************************************************************************
            strSql = "UPDATE [PosProductMenu] SET" & _
               " [ProductMenuParentGuid] = @ProductMenuParentGuid" & _
               ", [ProductMenuPage] = @ProductMenuPage" & _
               ", [ProductMenuXPos] = @ProductMenuXPos" & _
               ", [ProductMenuYPos] = @ProductMenuYPos" & _
               ", [ProductMenuWidth] = @ProductMenuWidth" & _
               ", [ProductMenuHeight] = @ProductMenuHeight" & _
               ", [ProductMenuText] = @ProductMenuText" & _
               ", [ProductMenuImage] = @ProductMenuImage" & _
               ", [ProductMenuProductCode] = @ProductMenuProductCode" & _
               ", [ProductMenuFont] = @ProductMenuFont" & _
               ", [ProductMenuFontSize] = @ProductMenuFontSize" & _
               ", [ProductMenuFontStyle] = @ProductMenuFontStyle" & _
               ", [ProductMenuFontAlignment] = @ProductMenuFontAlignment" & _
               ", [ProductMenuFontColor] = @ProductMenuFontColor" & _
               ", [ProductMenuFontOutlineColor] = @ProductMenuFontOutlineColor" & _
               ", [ProductMenuOutlineSize] = @ProductMenuOutlineSize" & _
               ", [ProductMenuBackgroundColor] = @ProductMenuBackgroundColor" & _
               " WHERE [ProductMenuGuid] = @ProductMenuGuid"


            ' Create SQL command object
            Using scCmd As New SqlCommand(strSql, _
                                          scConnection, stTransaction)

               ' The 60-second limit applies to this statement only.
               scCmd.CommandTimeout = 60


               ' Add fields to SQL command object
               scCmd.Parameters.Add("@ProductMenuGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuGuid)
               ' The parent guid is bound straight from the row with no HasValue branch, as in the
               ' non-transaction row overload.
               scCmd.Parameters.Add("@ProductMenuParentGuid", SqlDbType.UniqueIdentifier).Value = drRow(FieldNameProductMenuParentGuid)
               scCmd.Parameters.Add("@ProductMenuPage", SqlDbType.Int).Value = drRow(FieldNameProductMenuPage)
               scCmd.Parameters.Add("@ProductMenuXPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuXPos)
               scCmd.Parameters.Add("@ProductMenuYPos", SqlDbType.Int).Value = drRow(FieldNameProductMenuYPos)
               scCmd.Parameters.Add("@ProductMenuWidth", SqlDbType.Int).Value = drRow(FieldNameProductMenuWidth)
               scCmd.Parameters.Add("@ProductMenuHeight", SqlDbType.Int).Value = drRow(FieldNameProductMenuHeight)
               scCmd.Parameters.Add("@ProductMenuText", SqlDbType.NVarChar).Value = drRow(FieldNameProductMenuText)
               ' The image is bound from the row as is; NULL is written only if the row itself
               ' supplies a null value.
               scCmd.Parameters.Add("@ProductMenuImage", SqlDbType.Image).Value = drRow(FieldNameProductMenuImage)
               scCmd.Parameters.Add("@ProductMenuProductCode", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuProductCode)
               scCmd.Parameters.Add("@ProductMenuFont", SqlDbType.VarChar).Value = drRow(FieldNameProductMenuFont)
               scCmd.Parameters.Add("@ProductMenuFontSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuFontSize)
               scCmd.Parameters.Add("@ProductMenuFontStyle", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontStyle)
               scCmd.Parameters.Add("@ProductMenuFontAlignment", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontAlignment)
               scCmd.Parameters.Add("@ProductMenuFontColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontColor)
               scCmd.Parameters.Add("@ProductMenuFontOutlineColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuFontOutlineColor)
               scCmd.Parameters.Add("@ProductMenuOutlineSize", SqlDbType.Decimal).Value = drRow(FieldNameProductMenuOutlineSize)
               scCmd.Parameters.Add("@ProductMenuBackgroundColor", SqlDbType.Int).Value = drRow(FieldNameProductMenuBackgroundColor)


               ' Execute Sql command
               scCmd.ExecuteNonQuery()

            End Using

         Catch exThread As Threading.ThreadAbortException
            ' A thread abort passes through unwrapped, after being logged.
            objPerformance.Exception(exThread)
            Throw

         Catch ex As Exception
            ' The exception is logged before it is wrapped.
            objPerformance.Exception(ex)
            ' The wrapped exception keeps the original as InnerException, matching every other
            ' overload in this class.
            Throw New ApplicationException("clsDbPosProductMenu.Update: Error updating record in table ""PosProductMenu"": " & ex.Message, ex)
         End Try
      End Using
   End Sub

#End Region

End Class
