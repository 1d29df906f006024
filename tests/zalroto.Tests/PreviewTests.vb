Public Class PreviewTests
End Class
