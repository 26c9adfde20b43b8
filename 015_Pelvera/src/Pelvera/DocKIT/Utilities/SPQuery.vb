' Holds the settings of one list query as plain mutable state: the CAML text, a threshold-safe
' alternative query with a flag for whether it may be used, view fields and attributes, a row
' limit, and scope, date and meeting-instance options. No member validates or combines the values;
' callers fill the properties and read them back. The constructor sets the defaults, and the
' string constants let callers build a Where clause for a single item.
Imports Pelvera.DocKIT.Core

Namespace Pelvera.DocKIT.Utilities
	Public Class SPQuery
		''' <summary>CAML that selects one item by its ID, or by its file name, when the value is put between start and end.</summary>
		Public Const XmlItemIdQueryStart As String = "<Where><Eq><FieldRef Name='ID' /><Value Type='Counter'>"
		Public Const XmlFileRefQueryStart As String = "<Where><Eq><FieldRef Name='FileLeafRef' /><Value Type='Text'>"
		''' <summary>
		''' Both starts open Where, Eq and Value in that order, so this one end closes either; for
		''' example XmlItemIdQueryStart &amp; "5" &amp; XmlItemIdQueryEnd selects the item whose ID
		''' is 5.
		''' </summary>
		Public Const XmlItemIdQueryEnd As String = "</Value></Eq></Where>"

		Private _query As String
		Private _thresholdSafeQuery As String
		Private _viewFields As String
		Private _viewAttributes As String
		Private _rowLimit As Integer
		Private _includeMandatoryColumns As Boolean
		Private _datesInUTC As Boolean
		Private _recursiveScope As Boolean
		Private _canUseThresholdSafeQuery As Boolean
		Private _meetingInstanceId As String
		Private _isMeetingInstance As Boolean

		''' <summary>
		''' Defaults are UTC dates, mandatory columns included, at most 1000 rows, a non-recursive
		''' scope and no meeting instance; ThresholdSafeQuery and ViewData stay Nothing and
		''' CanUseThresholdSafeQuery stays False until set.
		''' </summary>
		Public Sub New()
			_query = String.Empty
			_datesInUTC = True
			_includeMandatoryColumns = True
			_rowLimit = 1000
			_viewFields = String.Empty
			' The view attributes start as SharedValues.Attr_Recursive while RecursiveScope starts
			' False; the two are stored separately and nothing here keeps them in step.
			_viewAttributes = SharedValues.Attr_Recursive
			_recursiveScope = False
			_meetingInstanceId = String.Empty
			_isMeetingInstance = False
		End Sub

		Public Property Query() As String
			Get
				Return _query
			End Get
			Set(ByVal value As String)
				_query = value
			End Set
		End Property

		Public Property ViewData() As String
			Get
				Return m_ViewData
			End Get
			Set(ByVal value As String)
				m_ViewData = value
			End Set
		End Property
		Private m_ViewData As String

		Public Property ThresholdSafeQuery() As String
			Get
				Return _thresholdSafeQuery
			End Get
			Set(ByVal value As String)
				_thresholdSafeQuery = value
			End Set
		End Property

		Public Property ViewFields() As String
			Get
				Return _viewFields
			End Get
			Set(ByVal value As String)
				_viewFields = value
			End Set
		End Property

		Public Property ViewAttributes() As String
			Get
				Return _viewAttributes
			End Get
			Set(ByVal value As String)
				_viewAttributes = value
			End Set
		End Property

		Public Property RowLimit() As Integer
			Get
				Return _rowLimit
			End Get
			Set(ByVal value As Integer)
				_rowLimit = value
			End Set
		End Property

		Public Property IncludeMandatoryColumns() As Boolean
			Get
				Return _includeMandatoryColumns
			End Get
			Set(ByVal value As Boolean)
				_includeMandatoryColumns = value
			End Set
		End Property

		Public Property DatesInUTC() As Boolean
			Get
				Return _datesInUTC
			End Get
			Set(ByVal value As Boolean)
				_datesInUTC = value
			End Set
		End Property

		Public Property RecursiveScope() As Boolean
			Get
				Return _recursiveScope
			End Get
			Set(ByVal value As Boolean)
				_recursiveScope = value
			End Set
		End Property

		Public Property CanUseThresholdSafeQuery() As Boolean
			Get
				Return _canUseThresholdSafeQuery
			End Get
			Set(ByVal value As Boolean)
				_canUseThresholdSafeQuery = value
			End Set
		End Property

		Public Property MeetingInstanceId() As String
			Get
				Return _meetingInstanceId
			End Get
			Set(ByVal value As String)
				_meetingInstanceId = value
			End Set
		End Property

		Public Property IsMeetingInstance() As Boolean
			Get
				Return _isMeetingInstance
			End Get
			Set(ByVal value As Boolean)
				_isMeetingInstance = value
			End Set
		End Property
	End Class
End Namespace
