Option Strict On
Option Explicit On

Namespace My.Resources

    ' The strings and the image of My Project/Resources.resx (manifest resource
    ' WindowsApplication1.Resources.resources), read for the current UI culture; only the neutral
    ' English set exists. Same shape as the VbMyResourcesResXFileCodeGenerator output, so Visual
    ' Studio can regenerate this file from the resx.
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property AMEnotRainfall() As String
            Get
                Return ResourceManager.GetString("AMEnotRainfall", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property durationNotInteger() As String
            Get
                Return ResourceManager.GetString("durationNotInteger", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorCoefVar() As String
            Get
                Return ResourceManager.GetString("errorCoefVar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorLoadingDat() As String
            Get
                Return ResourceManager.GetString("errorLoadingDat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsHydrogram() As String
            Get
                Return ResourceManager.GetString("errorsHydrogram", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsOpeningBasin() As String
            Get
                Return ResourceManager.GetString("errorsOpeningBasin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsOpeningCauce() As String
            Get
                Return ResourceManager.GetString("errorsOpeningCauce", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsReadingAME() As String
            Get
                Return ResourceManager.GetString("errorsReadingAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsReadingEF() As String
            Get
                Return ResourceManager.GetString("errorsReadingEF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsReadingFN() As String
            Get
                Return ResourceManager.GetString("errorsReadingFN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsReadingQTR() As String
            Get
                Return ResourceManager.GetString("errorsReadingQTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsReadingTopo() As String
            Get
                Return ResourceManager.GetString("errorsReadingTopo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property errorsSlope() As String
            Get
                Return ResourceManager.GetString("errorsSlope", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesAME() As String
            Get
                Return ResourceManager.GetString("filesAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesDAT() As String
            Get
                Return ResourceManager.GetString("filesDAT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesGRD() As String
            Get
                Return ResourceManager.GetString("filesGRD", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesHECHMS() As String
            Get
                Return ResourceManager.GetString("filesHECHMS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesHECRAS() As String
            Get
                Return ResourceManager.GetString("filesHECRAS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesQTR() As String
            Get
                Return ResourceManager.GetString("filesQTR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property filesSHP() As String
            Get
                Return ResourceManager.GetString("filesSHP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GraphTitle() As String
            Get
                Return ResourceManager.GetString("GraphTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GraphXaxis() As String
            Get
                Return ResourceManager.GetString("GraphXaxis", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property GraphYaxis() As String
            Get
                Return ResourceManager.GetString("GraphYaxis", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HECRAS_logo() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("HECRAS_logo", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property helpFileName() As String
            Get
                Return ResourceManager.GetString("helpFileName", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HMSPathContainsNumbers() As String
            Get
                Return ResourceManager.GetString("HMSPathContainsNumbers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property HMSPathContainsSpaces() As String
            Get
                Return ResourceManager.GetString("HMSPathContainsSpaces", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentAME() As String
            Get
                Return ResourceManager.GetString("inexistentAME", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentAMEPath() As String
            Get
                Return ResourceManager.GetString("inexistentAMEPath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentBasinHms() As String
            Get
                Return ResourceManager.GetString("inexistentBasinHms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentEF() As String
            Get
                Return ResourceManager.GetString("inexistentEF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentFlowFile() As String
            Get
                Return ResourceManager.GetString("inexistentFlowFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentFN() As String
            Get
                Return ResourceManager.GetString("inexistentFN", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentGridHms() As String
            Get
                Return ResourceManager.GetString("inexistentGridHms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentHecHms() As String
            Get
                Return ResourceManager.GetString("inexistentHecHms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentHecRas() As String
            Get
                Return ResourceManager.GetString("inexistentHecRas", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentRunHms() As String
            Get
                Return ResourceManager.GetString("inexistentRunHms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property inexistentTopo() As String
            Get
                Return ResourceManager.GetString("inexistentTopo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property iniciaHecHms() As String
            Get
                Return ResourceManager.GetString("iniciaHecHms", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblAccept() As String
            Get
                Return ResourceManager.GetString("lblAccept", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblCancel() As String
            Get
                Return ResourceManager.GetString("lblCancel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblCoefVar() As String
            Get
                Return ResourceManager.GetString("lblCoefVar", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblCoefVarForm() As String
            Get
                Return ResourceManager.GetString("lblCoefVarForm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblHydroForm() As String
            Get
                Return ResourceManager.GetString("lblHydroForm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblParamHydro() As String
            Get
                Return ResourceManager.GetString("lblParamHydro", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblSlope() As String
            Get
                Return ResourceManager.GetString("lblSlope", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lblSlopeForm() As String
            Get
                Return ResourceManager.GetString("lblSlopeForm", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property newProject() As String
            Get
                Return ResourceManager.GetString("newProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noAMEParameterSelected() As String
            Get
                Return ResourceManager.GetString("noAMEParameterSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noAMEselected() As String
            Get
                Return ResourceManager.GetString("noAMEselected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noBasinFileSelected() As String
            Get
                Return ResourceManager.GetString("noBasinFileSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noCauceSelected() As String
            Get
                Return ResourceManager.GetString("noCauceSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noDeterminedNumberScenarios() As String
            Get
                Return ResourceManager.GetString("noDeterminedNumberScenarios", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noDurationSpecified() As String
            Get
                Return ResourceManager.GetString("noDurationSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noEFSelected() As String
            Get
                Return ResourceManager.GetString("noEFSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noFieldArea() As String
            Get
                Return ResourceManager.GetString("noFieldArea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noFlowSelected() As String
            Get
                Return ResourceManager.GetString("noFlowSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noFNSelected() As String
            Get
                Return ResourceManager.GetString("noFNSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noHecHmsSelected() As String
            Get
                Return ResourceManager.GetString("noHecHmsSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noHecRasSelected() As String
            Get
                Return ResourceManager.GetString("noHecRasSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noLinesInRiverBed() As String
            Get
                Return ResourceManager.GetString("noLinesInRiverBed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noPointXInRiverBed() As String
            Get
                Return ResourceManager.GetString("noPointXInRiverBed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noPointYInRiverBed() As String
            Get
                Return ResourceManager.GetString("noPointYInRiverBed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noPolygonsInBasin() As String
            Get
                Return ResourceManager.GetString("noPolygonsInBasin", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noResAMEFilename() As String
            Get
                Return ResourceManager.GetString("noResAMEFilename", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noRunFile() As String
            Get
                Return ResourceManager.GetString("noRunFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noRunSpecified() As String
            Get
                Return ResourceManager.GetString("noRunSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property noTopoSelected() As String
            Get
                Return ResourceManager.GetString("noTopoSelected", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumScenariosEqualZero() As String
            Get
                Return ResourceManager.GetString("NumScenariosEqualZero", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumScenariosLess25000() As String
            Get
                Return ResourceManager.GetString("NumScenariosLess25000", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property NumScenariosNotNumeric() As String
            Get
                Return ResourceManager.GetString("NumScenariosNotNumeric", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property pointOutTopo() As String
            Get
                Return ResourceManager.GetString("pointOutTopo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property processCanceled() As String
            Get
                Return ResourceManager.GetString("processCanceled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property processEndWithErrors() As String
            Get
                Return ResourceManager.GetString("processEndWithErrors", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property processOK() As String
            Get
                Return ResourceManager.GetString("processOK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProgressLabelAMELoad() As String
            Get
                Return ResourceManager.GetString("ProgressLabelAMELoad", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property rainDistribTableIncomplete() As String
            Get
                Return ResourceManager.GetString("rainDistribTableIncomplete", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property scenario() As String
            Get
                Return ResourceManager.GetString("scenario", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property seeFile() As String
            Get
                Return ResourceManager.GetString("seeFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property simplifiedDataError() As String
            Get
                Return ResourceManager.GetString("simplifiedDataError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property unexpectedError() As String
            Get
                Return ResourceManager.GetString("unexpectedError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property warningBasinShape() As String
            Get
                Return ResourceManager.GetString("warningBasinShape", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property warningBedShape() As String
            Get
                Return ResourceManager.GetString("warningBedShape", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property wrongDAT() As String
            Get
                Return ResourceManager.GetString("wrongDAT", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
