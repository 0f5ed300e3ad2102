' Holds option values in typed properties with defaults and moves them to and from the "Optionen"
' element under //DPS of an XML document through the Settings helper. Read must run before Save,
' because Save uses the document that Read stored. Several path defaults are built from other path
' defaults when the object is constructed.
Option Explicit On
Option Strict On

Imports System.Xml
Imports DPS.FrameWork.Common
Imports System.Security
Imports System.ComponentModel

Namespace Options
Public Class OptionsModel
    Implements ICloneable

    Private Const CRootNode = "Optionen"
    Private _xmlSwoodHelper As XmlDocument

#Region "Datenbank"
	Public Property DatabaseServer As String = ""
	Public Property DatabaseDatabase As String = ""
	Public Property DatabaseUser As String = ""
	<Settings.SettingsCrypt()> Public Property DatabasePassword As String = ""
    Public Property DatabaseWindowsAuthentication As Boolean = True

    ''' <summary>
    ''' Copies the stored password character by character into a SecureString, and an empty password
    ''' gives an empty one. The result is not made read-only, so callers can still change it.
    ''' </summary>
    Public Function GetDatabasePassword() As SecureString
        Dim Result = New SecureString()
        For Each ch As Char In DatabasePassword
            Result.AppendChar(ch)
        Next
        Return Result
    End Function
#End Region


#Region "Pfade"
    Public Property PathSWOODHelperExport As String = "C:\TEMP\SWOODHelper"
    Public Property PathSWOODTemp As String = "C:\TEMP\SWOOD"
	Public Property PathSWOODData As String = "C:\SWOODData"
    ''' <summary>
    ''' Initializers run in declaration order, so this default becomes "C:\SWOODData\SWOODReport". A
    ''' PathSWOODData value read later does not update this or the other derived defaults.
    ''' </summary>
    Public Property PathSWOODReport As String = $"{PathSWOODData}\SWOODReport"
    Public Property PathSWOODProgram As String = $"{PathSWOODData}\SWOODProgramme"
    Public Property PathSWOODIdentifierCADStoragePath As String = "\CAD\"
#End Region

#Region "Numbers"
    Public Property NumbersIdenticalPartNumberType As IdenticalPartNumberTypeEnum = IdenticalPartNumberTypeEnum.ProjectSpecific
    Public Property NumbersIdenticalPartNumberFeatures As IdenticalPartNumberFeaturesEnum = IdenticalPartNumberFeaturesEnum.GeometryAndMaterial
    Public Property NumbersIdenticalPartNumberPrefix As String = "G"
    Public Property NumbersIdenticalPartNumberDigits As Integer = 3
#End Region

#Region "Vorlagen"
    'Vorlagen
    Public Property TemplateSWOODHelperXml As String = $"{PathSWOODData}\Vorlagen\XML\SWOODHelper.xml"
    Public Property TemplateBom As String = $"{PathSWOODData}\Vorlagen\Stuecklisten\JobWorksReportingBOM.sldbomtbt"
    Public Property TemplateSWOODCenterServerDBXMLVorlage As String = $"{PathSWOODData}\Vorlagen\XML\SWOODCenterServerDBVorlage.xml"
    Public Property TemplateDebugPath As String = $"{PathSWOODData}\Vorlagen\QuateTor\JobWorksReporting\_JobWorksReportingLOG"
#End Region

#Region "Email"
    Public Property EmailSender As String = ""
    Public Property EmailSMTP As String = ""
    Public Property EmailPort As String = ""
    Public Property EmailSSL As Boolean = True
    Public Property EmailUser As String = ""
#End Region

#Region "SwoodCenter"

    ''' <summary>
    ''' The interpolation only copies PathSWOODTemp's default, "C:\TEMP\SWOOD".
    ''' </summary>
    Public Property SWOODCenterArticlePathTemp As String = $"{PathSWOODTemp}"
    Public Property SWOODCenterArticlePath As String = $"{PathSWOODData}\SWOODCenter\Artikel"
    Public Property SWOODCenterServerDBXML As String = $"{PathSWOODTemp}\SWOODCenterServerDB.xml"
    Public Property SWOODCenterIP As String = "127.0.0.1"
    Public Property SWOODCenterPort As String = "9000"
#End Region

#Region "Verzeichnisse füllen"
    Public Property SWOODDesignAddin As String = "{3a0d8174-9e68-409d-b355-1607d3663304}"
    Public Property SWOODCAMAddin As String = "{d0864a4c-220f-4951-a00e-8de878befac1}"
#End Region

#Region "SwoodHelper"
    <Settings.SettingsIgnore()> Public ReadOnly Property PcName As String = Environment.MachineName
#End Region

	''' <summary>
	''' The document is kept even when the options element is missing. In that case every property
	''' keeps its default and Save can create the element later.
	''' </summary>
	Public Sub Read(xmlSwoodHelper As XmlDocument)
		_xmlSwoodHelper = xmlSwoodHelper
		Dim nodRoot = xmlSwoodHelper.SelectSingleNode($"//DPS/{CRootNode}")
		If nodRoot Is Nothing Then Return

		Dim optionSettings = New Settings(xmlSwoodHelper, nodRoot)
		optionSettings.ReadClassProperties(Me)

	End Sub

	Public Function Save() As Boolean
        Dim nodRoot As XmlNode = _xmlSwoodHelper.SelectSingleNode($"//DPS/{CRootNode}")
		If nodRoot Is Nothing Then
			' The new element is appended under the first DPS element. If the document has no DPS
			' element, SelectSingleNode returns Nothing and the call fails.
			nodRoot = _xmlSwoodHelper.CreateElement(CRootNode)
			_xmlSwoodHelper.SelectSingleNode("//DPS").AppendChild(nodRoot)
		End If

		Dim optionSettings = New Settings(_xmlSwoodHelper, nodRoot)
		optionSettings.WriteClassProperties(Me)

		' Always returns True. Failures show up as exceptions instead.
		Return True
	End Function

	Public Function Clone() As Object Implements ICloneable.Clone
		' MemberwiseClone is shallow, so a clone shares the same XmlDocument, and saving the clone
		' writes into the original's document.
		Return DirectCast(MemberwiseClone(), OptionsModel)
	End Function
End Class
End Namespace
