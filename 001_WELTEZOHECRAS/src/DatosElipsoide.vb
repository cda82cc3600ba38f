''' <summary>
''' Plain value type bundling five public Double fields, with no behaviour.
''' </summary>
Structure DatosElipsoide

    Public a As Double
    Public b As Double
    Public c As Double
    Public e1 As Double
    Public e2 As Double

End Structure
