''' <summary>
''' Element type of Form1.Men; the menus themselves are held in the Men_* arrays.
''' </summary>
Public Class MenuData
End Class
