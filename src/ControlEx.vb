''' <summary>
''' The form's buttons, radio buttons and label; the designer sets only their standard properties.
''' </summary>
Public Class ButtonEx
    Inherits Button
End Class

Public Class RadioButtonEx
    Inherits RadioButton
End Class

Public Class LabelEx
    Inherits Label
End Class
