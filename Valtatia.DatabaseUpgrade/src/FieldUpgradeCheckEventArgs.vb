''' <summary>
''' Carries the table and column names, plus the target and source column definitions, for one
''' column comparison. The Friend constructor sets every value once, and all are read-only
''' afterwards.
''' </summary>
Public Class FieldUpgradeCheckEventArgs
    Inherits System.EventArgs

    Public ReadOnly Property Table As String
    Public ReadOnly Property Column As String
    Public ReadOnly Property TargetColumn As Column
    Public ReadOnly Property SourceColumn As Column

    Friend Sub New(ByVal strTable As String, ByVal strColumn As String, ByVal cTargetColumn As Column, cSourceColumn As Column)
        Me.Table = strTable
        Me.Column = strColumn
        Me.TargetColumn = cTargetColumn
        Me.SourceColumn = cSourceColumn
    End Sub
End Class
