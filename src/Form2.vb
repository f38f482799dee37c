''' <summary>
''' Completion dialog shown after an interactive install. Its OK button has DialogResult OK, so a
''' click closes it.
''' </summary>
Public Class Form2

End Class
