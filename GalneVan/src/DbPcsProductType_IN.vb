Partial Public Class DbPcsProductType
End Class
