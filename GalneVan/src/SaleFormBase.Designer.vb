Partial Class SaleFormBase

#Region "Override Methods"
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If Not m_blnDisposed Then
            m_blnDisposed = True
            Destructor()
        End If
        MyBase.Dispose(disposing)
    End Sub
#End Region

End Class
