Partial Public NotInheritable Class clsDbProductAdditional
    Partial Public Class clsDrProductAdditional
        Inherits Global.System.Data.DataRow

        Private m_dtProductAdditional As clsDtProductAdditional

        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.m_dtProductAdditional = CType(Me.Table, clsDtProductAdditional)
        End Sub

        Public Property ProductAdditionalID() As System.Guid
            Get
                Dim i As System.Object = Me(Me.m_dtProductAdditional.ProductAdditionalIDColumn)
                If i Is Nothing Then Return Nothing
                Return CType(i, System.Guid)
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductAdditionalIDColumn) = value
            End Set
        End Property

        Public Property ProductLogDateTime() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductLogDateTimeColumn), Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductLogDateTime' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductLogDateTimeColumn) = value
            End Set
        End Property

        Public Function IsProductLogDateTimeNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductLogDateTimeColumn)
        End Function

        Public Sub SetProductLogDateTimeNull()
            Me(Me.m_dtProductAdditional.ProductLogDateTimeColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductCode() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductCodeColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductCode' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductCodeColumn) = value
            End Set
        End Property

        Public Function IsProductCodeNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductCodeColumn)
        End Function

        Public Sub SetProductCodeNull()
            Me(Me.m_dtProductAdditional.ProductCodeColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property FreightCost() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.FreightCostColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FreightCost' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.FreightCostColumn) = value
            End Set
        End Property

        Public Function IsFreightCostNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.FreightCostColumn)
        End Function

        Public Sub SetFreightCostNull()
            Me(Me.m_dtProductAdditional.FreightCostColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductCoOLPercentage() As Integer
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductCoOLPercentageColumn), Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductCoOLPercentage' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductCoOLPercentageColumn) = value
            End Set
        End Property

        Public Function IsProductCoOLPercentageNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductCoOLPercentageColumn)
        End Function

        Public Sub SetProductCoOLPercentageNull()
            Me(Me.m_dtProductAdditional.ProductCoOLPercentageColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductCoOLDescription() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductCoOLDescriptionColumn), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductCoOLDescription' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductCoOLDescriptionColumn) = value
            End Set
        End Property

        Public Function IsProductCoOLDescriptionNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductCoOLDescriptionColumn)
        End Function

        Public Sub SetProductCoOLDescriptionNull()
            Me(Me.m_dtProductAdditional.ProductCoOLDescriptionColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductCoOLLogo() As Boolean
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductCoOLLogoColumn), Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductCoOLLogo' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductCoOLLogoColumn) = value
            End Set
        End Property

        Public Function IsProductCoOLLogoNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductCoOLLogoColumn)
        End Function

        Public Sub SetProductCoOLLogoNull()
            Me(Me.m_dtProductAdditional.ProductCoOLLogoColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductAdditionalLabelName1() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductAdditionalLabelName1Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductAdditionalLabelName1' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductAdditionalLabelName1Column) = value
            End Set
        End Property

        Public Function IsProductAdditionalLabelName1Null() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductAdditionalLabelName1Column)
        End Function

        Public Sub SetProductAdditionalLabelName1Null()
            Me(Me.m_dtProductAdditional.ProductAdditionalLabelName1Column) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductAdditionalLabelName2() As String
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductAdditionalLabelName2Column), String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductAdditionalLabelName2' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductAdditionalLabelName2Column) = value
            End Set
        End Property

        Public Function IsProductAdditionalLabelName2Null() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductAdditionalLabelName2Column)
        End Function

        Public Sub SetProductAdditionalLabelName2Null()
            Me(Me.m_dtProductAdditional.ProductAdditionalLabelName2Column) = Global.System.Convert.DBNull
        End Sub

        Public Property ProductCreated() As Date
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.ProductCreatedColumn), Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductCreated' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.ProductCreatedColumn) = value
            End Set
        End Property

        Public Function IsProductCreatedNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.ProductCreatedColumn)
        End Function

        Public Sub SetProductCreatedNull()
            Me(Me.m_dtProductAdditional.ProductCreatedColumn) = Global.System.Convert.DBNull
        End Sub

        Public Property VehicleID() As Decimal
            Get
                Try
                    Return CType(Me(Me.m_dtProductAdditional.VehicleIDColumn), Decimal)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'VehicleID' in table 'dtDataTable' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.m_dtProductAdditional.VehicleIDColumn) = value
            End Set
        End Property

        Public Function IsVehicleIDNull() As Boolean
            Return Me.IsNull(Me.m_dtProductAdditional.VehicleIDColumn)
        End Function

        Public Sub SetVehicleIDNull()
            Me(Me.m_dtProductAdditional.VehicleIDColumn) = Global.System.Convert.DBNull
        End Sub
    End Class

    '''<summary>
    '''Row event argument class
    '''</summary>
    Public Class clsDtProductAdditionalRowChangeEventArgs
        Inherits Global.System.EventArgs

        Private eventRow As clsDrProductAdditional
        Private eventAction As Global.System.Data.DataRowAction

        Public Sub New(ByVal row As clsDrProductAdditional, ByVal action As Global.System.Data.DataRowAction)
            MyBase.New()
            Me.eventRow = row
            Me.eventAction = action
        End Sub

        Public ReadOnly Property Row() As clsDrProductAdditional
            Get
                Return Me.eventRow
            End Get
        End Property

        Public ReadOnly Property Action() As Global.System.Data.DataRowAction
            Get
                Return Me.eventAction
            End Get
        End Property
    End Class
End Class
