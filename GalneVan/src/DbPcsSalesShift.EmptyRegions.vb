Imports System.Data.SqlClient

Partial Public Class DbPcsSalesShift

#Region "Events"

#End Region

#Region "Fields/Properties"

#End Region

#Region "Methods"

#End Region

#Region "Methods for events"

#End Region

#Region "Helper classes"

#End Region

End Class
