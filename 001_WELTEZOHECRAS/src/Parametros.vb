''' <summary>
''' Bundles twenty-one Double working values; inside a Structure, Dim makes each field Public, so
''' callers read and write them directly, and assigning the structure copies all of them.
''' </summary>
Structure Parametros

    Dim fi As Double
    Dim nu As Double
    Dim a, b As Double
    Dim A1, A2 As Double
    Dim J2 As Double
    Dim J4 As Double
    Dim J6 As Double
    Dim alfa As Double
    Dim beta As Double
    Dim gama As Double
    Dim lambda As Double
    Dim deltalambda As Double
    Dim zeta As Double
    Dim eta As Double
    Dim tau As Double
    Dim xi As Double
    Dim SenHxi As Double
    Dim Bfi As Double
    Dim fi_final As Double

End Structure
