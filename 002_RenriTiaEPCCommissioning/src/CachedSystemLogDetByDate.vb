Imports System.ComponentModel
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource


''' <summary>
''' Component that lets a report viewer cache SystemLogDetByDate instances instead of building one
''' per request.
''' </summary>
<ToolboxBitmapAttribute(GetType(CrystalDecisions.Shared.ExportOptions), "report.bmp")> _
Public Class CachedSystemLogDetByDate
	Inherits System.ComponentModel.Component
	Implements CrystalDecisions.ReportSource.ICachedReport

	'/ Default constructor
	Public Sub New()
		MyBase.New()
	End Sub

	''' <summary>
	''' Always cacheable; the setter ignores any assigned value.
	''' </summary>
	Public Overridable Property IsCacheable() As Boolean Implements CrystalDecisions.ReportSource.ICachedReport.IsCacheable
		Get
			Return True
		End Get
		Set(ByVal Value As Boolean)
				' do nothing
		End Set
	End Property

	''' <summary>
	''' False, so each cached report keeps its own database logon details.
	''' </summary>
	Public Overridable Property ShareDBLogonInfo() As Boolean  Implements CrystalDecisions.ReportSource.ICachedReport.ShareDBLogonInfo
		Get
			Return False
		End Get
		Set(ByVal Value As Boolean)
				' do nothing
		End Set
	End Property

	''' <summary>
	''' Uses the library default timeout; assignments are ignored.
	''' </summary>
	Public Overridable Property CacheTimeOut() As TimeSpan Implements CrystalDecisions.ReportSource.ICachedReport.CacheTimeOut
		Get
			Return CrystalDecisions.ReportSource.CachedReportConstants.DEFAULT_TIMEOUT
		End Get
		Set(ByVal Value As TimeSpan)
				' do nothing
		End Set
	End Property

	''' <summary>
	''' Returns a new report each call. Copying Site places it in the same designer container as
	''' this component.
	''' </summary>
	Public Overridable Function CreateReport() As CrystalDecisions.CrystalReports.Engine.ReportDocument Implements CrystalDecisions.ReportSource.ICachedReport.CreateReport
		Dim rpt As SystemLogDetByDate
		rpt = New SystemLogDetByDate
		rpt.Site = Me.Site
		return rpt
	End Function
	' This method is used to define report-specific rules for creating
	' cache keys. Typically, these rules allow one or more RequestContext 
	' properties to be ignored when creating the key.

	Public Overridable Function GetCustomizedCacheKey(ByVal request As RequestContext) As String Implements ICachedReport.GetCustomizedCacheKey
		' Returning Nothing supplies no customised cache key.
		Dim key As String = Nothing

		Return key
	End Function
End Class
