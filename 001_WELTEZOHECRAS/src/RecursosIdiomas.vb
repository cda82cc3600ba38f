''' <summary>
''' Supplies every user-facing message in Spanish or English. Each property reads the current UI
''' culture on every call, so a culture change at run time affects the next message without
''' recreating this object.
''' </summary>
Public Class RecursosIdiomas

    ''' <summary>
    ''' Every property repeats this same two-way test, so adding another language means adding a
    ''' branch to every getter. No result is cached, and each call builds the message again from the
    ''' current culture.
    ''' </summary>
    Public ReadOnly Property ErrorNx() As String
        Get
            ' Only the first two characters of the IETF tag are compared, so "es-MX" and "es-ES"
            ' both give Spanish. Any other tag, including an empty one, falls through to English.
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Nx incorrecto"
            Else
                Return "Incorrect Nx"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The culture is read again on every property call. A message joined from several of these
    ''' properties could therefore mix languages if the UI culture changes between two reads.
    ''' </summary>
    Public ReadOnly Property ErrorNy() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Ny incorrecto"
            Else
                Return "Incorrect Ny"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The wildcard pattern in parentheses is only part of the displayed text. No file lookup or
    ''' existence check happens here, so the message is the same whatever files are on disk.
    ''' </summary>
    Public ReadOnly Property InexistentGeometry() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "No existe archivo de geometría (*.g*)"
            Else
                Return "Geometry file (*.g*) does not exist"
            End If
        End Get
    End Property
    Public ReadOnly Property InexistentPlan() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "No existe archivo de planes de gasto (*.p*)"
            Else
                Return "Plan file (*.p*) does not exist"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Like the geometry and plan messages, this returns a fixed sentence with no file name in it.
    ''' A caller that wants to name the missing file must append the name itself.
    ''' </summary>
    Public ReadOnly Property InexistentFlow() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "No existe archivo de gasto estacionario (*.f*)"
            Else
                Return "Flow file (*.f*) does not exist"
            End If
        End Get
    End Property
    ''' <summary>
    ''' North and South return bare words in the active language. A comparison against either result
    ''' gives a different string depending on the culture at the moment of the call.
    ''' </summary>
    Public ReadOnly Property North() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Norte"
            Else
                Return "North"
            End If
        End Get
    End Property
    Public ReadOnly Property South() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Sur"
            Else
                Return "South"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The hemisphere and UTM zone messages take no arguments, so the rejected value never appears
    ''' in the text.
    ''' </summary>
    Public ReadOnly Property InvalidHemis() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Hemisferio no válido"
            Else
                Return "Invalid hemisphere"
            End If
        End Get
    End Property
    Public ReadOnly Property InvalidZoneUTM() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Zona UTM no válido"
            Else
                Return "Invalid UTM zone"
            End If
        End Get
    End Property
    Public ReadOnly Property ProjectNotInitiated() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "No se ha inicializado el proyecto"
            Else
                Return "The project have not been initiated"
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only the bare word is returned, with no separator. LabelCreatingScenario ends in a space,
    ''' but this does not, so a caller joining a name here must add its own spacing.
    ''' </summary>
    Public ReadOnly Property Scenario() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Escenario"
            Else
                Return "Scenario"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The start label ends with an ellipsis and the matching end label does not. The pair reads as
    ''' an ongoing step followed by a completed one in both languages.
    ''' </summary>
    Public ReadOnly Property LabelHECRASBegins() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Inicia ejecución HEC-RAS..."
            Else
                Return "Initiating HEC-RAS execution..."
            End If
        End Get
    End Property
    Public ReadOnly Property LabelHECRASEnds() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Finaliza ejecución HEC-RAS"
            Else
                Return "HEC-RAS execution finished"
            End If
        End Get
    End Property
    Public ReadOnly Property ErrorSteadyFlowAnalysis() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Error en el análisis de flujo estacionario"
            Else
                Return "Error in steady flow analysis"
            End If
        End Get
    End Property
    ''' <summary>
    ''' This pairs with LabelExtractingResultsEnds below in the same way as the HEC-RAS start and
    ''' end labels, with the ellipsis only on the starting text.
    ''' </summary>
    Public ReadOnly Property LabelExtractingResults() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Extrayendo resultados..."
            Else
                Return "Extracting results..."
            End If
        End Get
    End Property
    ''' <summary>
    ''' As the default property, an instance can be indexed directly with a polygon ID to get this
    ''' message. An ID of Nothing is concatenated as an empty string.
    ''' </summary>
    Default Public ReadOnly Property ErrorPolygon(ByVal ID As String) As String
        Get
            ' For ID "12" under an English culture the result is "Error, the polygon 12 is
            ' complex". Under "es-MX" it is "Error, el polígono 12 es complejo".
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Error, el polígono " & ID & " es complejo"
            Else
                Return "Error, the polygon " & ID & " is complex"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The text only asks the user to check the model. No exception detail or file name is
    ''' included.
    ''' </summary>
    Public ReadOnly Property ErrorExtractingResults() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Error al extraer resultados del HEC-RAS. Verificar modelo"
            Else
                Return "Error extracting results from HEC-RAS. Verify model"
            End If
        End Get
    End Property
    Public ReadOnly Property LabelExtractingResultsEnds() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Extracción de resultados terminada"
            Else
                Return "Extracting results finished"
            End If
        End Get
    End Property
    ''' <summary>
    ''' The trailing space in both languages lets a scenario name be appended directly.
    ''' </summary>
    Public ReadOnly Property LabelCreatingScenario() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Creando escenario "
            Else
                Return "Creating scenario "
            End If
        End Get
    End Property
    ''' <summary>
    ''' Only the English branch ends with a space. Text appended directly after the Spanish result
    ''' is joined without a separator.
    ''' </summary>
    Public ReadOnly Property LabelAMECreated() As String
        Get
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "AME creado"
            Else
                Return "AME created "
            End If
        End Get
    End Property
    ''' <summary>
    ''' The two section IDs and the polygon ID are inserted verbatim and are not checked.
    ''' </summary>
    Public ReadOnly Property ErrorSection(ByVal IDsec1 As String, ByVal IDsec2 As String, ByVal IDpol As String) As String
        Get
            ' This is a parameterized property that is not the default, so it is read as
            ' instance.ErrorSection(a, b, c). For "5", "6" and "P1" in English it gives "Verify
            ' sections 5 and 6-  Polygon P1 is complex". The hyphen follows the second ID directly
            ' and is followed by two spaces.
            If Mid(My.Application.UICulture.IetfLanguageTag, 1, 2) = "es" Then
                Return "Verificar seccciones " & IDsec1 & " y " & IDsec2 & "-  Polígono " & IDpol & " es complejo"
            Else
                Return "Verify sections " & IDsec1 & " and " & IDsec2 & "-  Polygon " & IDpol & " is complex"
            End If
        End Get
    End Property


End Class
