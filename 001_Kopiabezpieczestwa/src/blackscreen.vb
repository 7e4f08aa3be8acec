''' <summary>
''' Covers the screen behind pasek while the backup runs. pasek closes it at the end, and its
''' "Ukryj" button minimizes it.
''' </summary>
Public Class blackscreen

End Class
