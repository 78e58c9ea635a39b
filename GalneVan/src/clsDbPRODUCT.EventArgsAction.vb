' Exposes, through the Action property, the DataRowAction held in eventAction by the PRODUCT
' row-change event arguments.
Imports System.ComponentModel


Partial Public NotInheritable Class clsDbPRODUCT

       Partial Public Class clsDtPRODUCTRowChangeEventArgs
           Inherits EventArgs

           Public ReadOnly Property Action() As DataRowAction
               Get
                   Return Me.eventAction
               End Get
           End Property

       End Class

   End Class
