''' <summary>
''' The report window. Form1's report routines append their lines to TextBox1 through the default
''' instance.
''' </summary>
Public Class Form10

End Class
