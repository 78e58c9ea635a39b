Partial Class KeyInputBase
End Class
