' Resolves SharePoint URLs through the Webs and SiteData web service proxies: the web that holds a
' page, the top-level site of a web, and the web's path relative to that site. Each shared method
' builds its own proxy aimed at the management endpoint for the given URL, takes credentials from
' the HttpRequestManager, makes one call and disposes the proxy in Finally. Failures are logged
' rather than thrown, and the method then returns a fallback value.
Imports Pelvera.DocKIT.Core
Imports Pelvera.DocKIT.Core.Logging
Imports Pelvera.DocKIT.Utilities.RequestManagement
Imports Pelvera.DocKIT.Utilities.SiteDataManagement
Imports Pelvera.DocKIT.Utilities.WebManagement

Namespace Pelvera.DocKIT.Utilities
	Public Class SPSite
		Public Sub New()
		End Sub

		''' <summary>
		''' Returns String.Empty when any step fails, since _webUrl then keeps its initial value.
		''' </summary>
		Public Shared Function GetWebUrl(pageUrl As String, manager As HttpRequestManager) As String
			Dim _webs As Webs = Nothing
			Dim _webUrl As String = String.Empty

			Try
				_webs = New Webs()
				_webs.Url = HttpRequestManager.GetManagementUrl(pageUrl, HttpRequestManager.ManagementType.Web)
				_webs.Credentials = manager.Credentials
				manager.AssociateCredentialConfiguration(_webs, pageUrl)
				_webUrl = _webs.WebUrlFromPageUrl(pageUrl)
			Catch ex As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPSite, SharedValues.Mtd_GetWebUrl, ex.Message)
			Finally
				If _webs IsNot Nothing Then
					_webs.Dispose()
					_webs = Nothing
				End If
			End Try

			Return _webUrl
		End Function

		''' <summary>
		''' On success the result is whatever GetSiteAndWeb leaves in _topSiteUrl; on failure the
		''' input webUrl comes back unchanged.
		''' </summary>
		Public Shared Function GetTopSiteUrl(webUrl As String, manager As HttpRequestManager) As String
			Dim _siteData As SiteData = Nothing
			Dim _topSiteUrl As String = String.Empty

			Try
				_siteData = New SiteData()
				_siteData.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.SiteData)
				_siteData.Credentials = manager.Credentials
				manager.AssociateCredentialConfiguration(_siteData, webUrl)

				LogService.ActiveLogWriter.WriteLine(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPSite, SharedValues.Mtd_GetTopSiteUrl, webUrl)

				Dim _webUrl As String = String.Empty
				_siteData.GetSiteAndWeb(webUrl, _topSiteUrl, _webUrl)
			Catch exp As Exception
				_topSiteUrl = webUrl ' Case of Access-Denied or Read-Only-Access (Public Internet Sites)
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPSite, SharedValues.Mtd_GetTopSiteUrl, exp.Message)
			Finally
				If _siteData IsNot Nothing Then
					_siteData.Dispose()
					_siteData = Nothing
				End If
			End Try

			Return _topSiteUrl
		End Function

		''' <summary>
		''' Uses the same proxy setup as GetTopSiteUrl but returns the part of the web URL that
		''' follows the top site URL.
		''' </summary>
		Public Shared Function GetSiteRelativeUrl(webUrl As String, manager As HttpRequestManager) As String
			Dim _siteData As SiteData = Nothing
			Dim _topSiteUrl As String = String.Empty
			Dim _siteRelativeUrl As String = String.Empty

			Try
				_siteData = New SiteData()
				_siteData.Url = HttpRequestManager.GetManagementUrl(webUrl, HttpRequestManager.ManagementType.SiteData)
				_siteData.Credentials = manager.Credentials
				manager.AssociateCredentialConfiguration(_siteData, webUrl)

				Dim _webUrl As String = String.Empty
				_siteData.GetSiteAndWeb(webUrl, _topSiteUrl, _webUrl)
				' The length check and the case-insensitive prefix check confirm the top site URL
				' leads the web URL before it is cut off. A web at the site root leaves an empty
				' remainder, so SharedValues.Frontslash is returned instead; a web whose URL is
				' the top site URL followed by "/team" gives "/team".
				If _webUrl.Length >= _topSiteUrl.Length AndAlso _webUrl.StartsWith(_topSiteUrl, StringComparison.InvariantCultureIgnoreCase) Then
					_siteRelativeUrl = _webUrl.Remove(0, _topSiteUrl.Length)
					If _siteRelativeUrl = String.Empty Then
						Return SharedValues.Frontslash
					Else
						Return _siteRelativeUrl
					End If
				End If
			Catch exp As Exception
				LogService.ActiveLogWriter.WriteError(Guid.Empty, SharedValues.Namespace & SharedValues.Dot & SharedValues.Cls_SPSite, SharedValues.Mtd_GetSiteRelativeUrl, exp.Message)
			Finally
				If _siteData IsNot Nothing Then
					_siteData.Dispose()
					_siteData = Nothing
				End If
			End Try

			' As in GetTopSiteUrl, the web is treated as its own top-level site when no relative part is resolved.
			Return SharedValues.Frontslash
		End Function
	End Class
End Namespace
