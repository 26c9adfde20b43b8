/*
 * Sends SharePoint REST requests and handles deleting items from the explorer list.
 * PostApiRequest, PutApiRequest and MKColAsync each fetch a new form digest from
 * _currentOnlineContext before they send. CreateNewList, CreateFolder and CreateFilePath build a
 * JSON body or an endpoint URI, send it through those helpers and return the numeric HTTP status.
 * MessageExplorerDelete handles items of the Other category by removing them from the import
 * queue. For any other item it asks for confirmation, deletes it on the server, then updates the
 * item list, the last breadcrumb's children and the displayed item count.
 */
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading.Tasks;
using System.Windows;
using System.Windows.Threading;
using Pelvera.DocKIT.Core;
using Pelvera.DocKIT.Core.Logging;
using Pelvera.DocKIT.Core.SharePoint;
using Pelvera.DocKIT.Core.Utilities;
using Pelvera.DocKIT.UX.Model;
using Pelvera.DocKIT.UX.View;
using SPUIManagement.Wizards.Views;
using Clientcontext = Microsoft.SharePoint.Client.ClientContext;
using Product = Pelvera.DocKIT.Core.Product;
using SPFileCollection = Microsoft.SharePoint.Client.FileCollection;
using SPListCollection = Microsoft.SharePoint.Client.ListCollection;

namespace Pelvera.DocKIT.UX.ViewModel
{
   public partial class SharePointExplorerListViewModel : ViewModelBase
   {
      #region Private methods

      private async Task CheckConfirmDeleteSharePointItemInQueue(SharePointItemModel sharepointItem)
      {
         try
         {
            // An entry matches only when both the source and the target URL match, ignoring case;
            // only the first match is taken, so any later duplicates stay in the queue.
            var itemsToImportModel = MainViewModel.ImportItems.Where(a => string.Equals(sharepointItem.SourceUrl, a.FilePath, StringComparison.InvariantCultureIgnoreCase) && string.Equals(sharepointItem.TargetUrl, a.TargetPath, StringComparison.InvariantCultureIgnoreCase)).FirstOrDefault();

            if (itemsToImportModel != null)
            {
               // Removes the item from both the visible list and the import queue, so neither one
               // shows an entry the other no longer has.
               SharePointItems.Remove(sharepointItem);
               MainViewModel.ImportItems.Remove(itemsToImportModel);
               // Records on SharePointOnlineItemsViewModel that the queue has changed.
               SharePointOnlineItemsViewModel._isDirty = true;
            }
         }
         catch (Exception exception)      
         {
            // The error is logged and not rethrown, so the caller carries on as if nothing was
            // removed.
            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CommonConstants.SharePointLibrary_Logname, $"{BusinessStrings.BS1338_CheckConfirmDeleteErrorMsg}", new[] { exception.Message });
         }
      }

      /// <summary>
      /// This method is meant to send a POST request to SharePoint Api endpoint
      /// </summary>
      /// <param name="requestBody">Request Body</param>
      /// <param name="requestUri">Request End Point Uri</param>
      /// <returns>Returns response message from SharePoint Api</returns>
      private async Task<HttpResponseMessage> PostApiRequest(string requestBody, string requestUri)
      {
         var client = _currentOnlineContext;
         StringContent content = new StringContent(requestBody, Encoding.UTF8);
         // A digest is requested on every call rather than cached, so each POST carries a current
         // form digest value.
         SPOnlineClaimsContext.ContextInformation contextInfo = await client.GetContextInformationAsync();

         // The digest and the content type go on the content headers, so they apply only to this
         // request and not to the shared client.
         content.Headers.Add(CommonConstants.HTTP_Header_FormDigest, contextInfo.FormDigestValue);
         content.Headers.ContentType = new MediaTypeHeaderValue(CommonConstants.ConstApplicationOdataVerbose);
         // Adds the data-format parameter to the content type, so the server gets the content type
         // and its parameter together.
         content.Headers.ContentType.Parameters.Add(new NameValueWithParametersHeaderValue(CommonConstants.ConstODataDataFormat, CommonConstants.ConstODataVerbose));

         return await client.PostAsync(requestUri, content);
      }

      private async Task<HttpResponseMessage> PutApiRequest(string requestBody, string requestUri)
      {
         var client = _currentOnlineContext;
         StringContent content = new StringContent(requestBody, Encoding.UTF8);
         SPOnlineClaimsContext.ContextInformation contextInfo = await client.GetContextInformationAsync();

         content.Headers.Add(CommonConstants.HTTP_Header_FormDigest, contextInfo.FormDigestValue);
         // The request still goes out through PostAsync; the request-method header carrying PUT
         // tells the server to treat it as a PUT.
         content.Headers.Add(CommonConstants.HTTP_Header_RequestHmthod, "PUT");
         content.Headers.ContentType = new MediaTypeHeaderValue(CommonConstants.ConstApplicationOdataVerbose);
         content.Headers.ContentType.Parameters.Add(new NameValueWithParametersHeaderValue(CommonConstants.ConstODataDataFormat, CommonConstants.ConstODataVerbose));

         return await client.PostAsync(requestUri, content);
      }

      private  async Task<HttpResponseMessage> MKColAsync(string requestUri)
      {
         var client = _currentOnlineContext;
         SPOnlineClaimsContext.ContextInformation contextInfo = await client.GetContextInformationAsync();

         // A new HttpClient over the context's handler keeps that handler's settings while keeping
         // these default headers out of the shared context.
         var http = new HttpClient(client._handler);
         http.DefaultRequestHeaders.Add(CommonConstants.HTTP_Header_FormDigest, contextInfo.FormDigestValue);
         http.DefaultRequestHeaders.Add(CommonConstants.HTTP_Header_RequestHmthod, CommonConstants.ConstMkCollection);

         // The body is an empty string; all the request details travel in the URI and the headers.
         return await http.PostAsync(requestUri, new StringContent(string.Empty));
      }

      private async Task<int> CreateNewList(string libraryName, int baseType, string siteUrl)
      {
         // The anonymous object serializes to a JSON body whose __metadata.type, Title,
         // BaseTemplate and AllowContentTypes come straight from these values.
         var jsonBody = JsonConvert.SerializeObject(new { __metadata = new { type = CommonConstants.MicrosoftSharePointList }, AllowContentTypes = true, Title = libraryName, BaseTemplate = baseType });
         var endPointUri = $"{siteUrl}{CommonConstants.SharePointApiCreateList}";

         var response = await PostApiRequest(jsonBody, endPointUri);
         // The status code enum is converted to its number, for example Created becomes 201, and
         // the caller judges success from it.
         return Convert.ToInt32(response.StatusCode);
      }

      private async Task<int> CreateFolder(string serverRelativeUrlWithFolderName, string sharePointListName, string siteUrl)
      {
         var title = new { __metadata = new { type = CommonConstants.SP_Folder }, ServerRelativeUrl = serverRelativeUrlWithFolderName };
         // Each double quote is doubled before Quoted() wraps the name, so a name such as a"b
         // becomes a""b inside the quotes.
         sharePointListName = sharePointListName.Replace("\"", "\"\"");
         var jsonBody = JsonConvert.SerializeObject(title);

         // The format constant takes the site URL as its first argument and the quoted list name
         // as its second.
         var endPointUri = string.Format(CommonConstants.SharePointApiCreateFolder, siteUrl, sharePointListName.Quoted());

         var response = await PostApiRequest(jsonBody, endPointUri);
         return Convert.ToInt32(response.StatusCode);
      }

      private async Task<int> CreateFilePath(string title, string path, string type)
      {
         int statusCode;
         // Doubles quotes the same way as CreateFolder before the title goes into the URI.
         title = title.Replace("\"", "\"\"");
         // This URI is kept only when type is neither the file type nor the folder type.
         var endPointUri = $"{path}'/Children/Add(@url='{title}')'";
         if (string.Equals(type, DataConstants.File_Type, StringComparison.InvariantCultureIgnoreCase))
         {
            endPointUri = string.Format(CommonConstants.SharePointApiCreateFile, path, title.Quoted());
         }
         else if (string.Equals(type, DataConstants.Folder_Type, StringComparison.InvariantCultureIgnoreCase))
         {
            endPointUri = string.Format(CommonConstants.SharePointApiCreateFolderPath, path, title.Quoted());
         }

         // The response is disposed once its status has been read; only the number leaves this
         // method.
         using (var response = await MKColAsync(endPointUri))
         {
            statusCode = Convert.ToInt32(response.StatusCode);
         }

         return statusCode;
      }

      #endregion Private methods


      /// <summary>
      /// Is used to delete the selected sharepoint item from the view.
      /// </summary>
      /// <param name="sharepointItem">Selected sharepoint item</param>
      public async void MessageExplorerDelete(SharePointItemModel sharepointItem)
      {
         try
         {
            // A null item skips all deletion work, but the item count below is still refreshed.
            if (sharepointItem != null)
            {
               // Items of the Other category are removed from the queue without a prompt or a
               // server call.
               if (sharepointItem.ItemCategory == SharePointItemCategory.Other)
               {
                  await CheckConfirmDeleteSharePointItemInQueue(sharepointItem);
               }
               else if (MessageBox.Show(MessageStrings.M005_DeleteSelectedItemMsg, Product.FullName, MessageBoxButton.OKCancel, MessageBoxImage.Question) == MessageBoxResult.OK)
               {
                  _sharePointExplorerViewModel.LoadingMsg = BusinessStrings.BS0780_DlgBox_LoadingMessage_Text;
                  if (sharepointItem.ItemCategory == SharePointItemCategory.List)
                  {
                     // For a list, the display name is stored as ServerRelativeUrl, so
                     // DeleteSharePointItems and the breadcrumb match below both use it.
                     sharepointItem.ServerRelativeUrl = sharepointItem.DisplayName;
                  }

                  var isDeleted = await DeleteSharePointItems(sharepointItem);
                  if (isDeleted)
                  {
                     SharePointItems.Remove(sharepointItem);
                     // Only the last, innermost breadcrumb is searched, so children cached under
                     // earlier breadcrumbs are left as they are.
                     SharePointBreadCrumbTreeItemDataModel breadCrumbItem = _SharePointBreadCrumbViewModel.SharePointBreadCrumbItems.LastOrDefault();
                     if (breadCrumbItem != null && breadCrumbItem.ItemChildren != null && breadCrumbItem.ItemChildren.Count > 0)
                     {
                        // A child must match both the category and the server-relative URL,
                        // ignoring case, before it is removed.
                        var breadCrumbTreeItem = breadCrumbItem.ItemChildren
                                                                .Where(a => a.ItemCategory == sharepointItem.ItemCategory && string.Equals(a.ServerRelativeUrl, sharepointItem.ServerRelativeUrl, StringComparison.InvariantCultureIgnoreCase))
                                                                .FirstOrDefault();

                        if (breadCrumbTreeItem != null)
                           breadCrumbItem.ItemChildren.Remove(breadCrumbTreeItem);
                     }
                  }
                  else
                  {
                     _sharePointExplorerViewModel.LoadingMsg = BusinessStrings.M009_DeleteErrorMsg;
                  }

                  // Keeps the success or error message on screen for two seconds before clearing
                  // it.
                  await Task.Delay(2000);
                  _sharePointExplorerViewModel.LoadingMsg = string.Empty;
               }
            }
         }
         catch (Exception exception)      
         {
            LogService.ActiveLogWriter.WriteError(Guid.NewGuid(), CommonConstants.SharePointLibrary_Logname, $"{BusinessStrings.BS1337_MessageExplorerDelete_ErrorMsg}", new[] { exception.Message });
         }
         // Runs after the try/catch on every path, including a null item, a cancelled prompt and a
         // logged error.
         await FileProperties.DisplaySharePointItemsCount(SharePointItems.Count);
      }
   }
}
