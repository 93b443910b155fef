''' <summary>
''' The controls the designer files create under these names; they add nothing to the standard ones.
''' </summary>
Public Class ButtonEx
    Inherits Button
End Class

Public Class CheckBoxEx
    Inherits CheckBox
End Class

Public Class RadioButtonEx
    Inherits RadioButton
End Class

Public Class LabelEx
    Inherits Label
End Class
