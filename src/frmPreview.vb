''' <summary>
''' Declares the form that frmMulti creates to run preview mode.
''' </summary>
Public Class frmPreview

End Class
