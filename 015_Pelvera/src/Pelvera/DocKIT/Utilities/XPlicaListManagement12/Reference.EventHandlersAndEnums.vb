Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.DocKIT.Utilities.XPlicaListManagement12

    ''' <summary>
    ''' Declares one callback signature per asynchronous web service operation, plus the enums that
    ''' XmlSerializer writes into that service's soap messages. Each delegate takes the raising
    ''' object as sender and an args object as e, and a handler bound to it receives both when that
    ''' operation's call completes. Most delegates give e an args type of its own for that
    ''' operation. The rest use the plain System.ComponentModel.AsyncCompletedEventArgs, so their
    ''' handlers see only Error, Cancelled and UserState. All the enums carry the same soap
    ''' namespace attribute, so the service receives their member names, not their numbers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ActivateSiteCollectionFeatureCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateSiteCollectionFeatureCompletedEventArgs)

    ''' <summary>
    ''' ActivateSiteFeature has the same two-argument shape as ActivateSiteCollectionFeature above,
    ''' but a separate delegate type. Each operation can therefore type e as its own args class.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ActivateSiteFeatureCompletedEventHandler(ByVal sender As Object, ByVal e As ActivateSiteFeatureCompletedEventArgs)

    ''' <summary>
    ''' AddAttachment and AddItem below both complete with plain AsyncCompletedEventArgs, so the
    ''' handler gets no identifier or result back. e.Error is the only report of failure.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AddAttachmentCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' With plain AsyncCompletedEventArgs, e.UserState is the only field that can tell apart
    ''' several AddItem calls that overlap. It holds the state value given for the call that
    ''' finished, so a distinct state per call keeps completions matched to their requests.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AddItemCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' AddOrUpdateListItem, unlike AddItem just above, completes with an args type of its own
    ''' rather than the plain AsyncCompletedEventArgs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AddOrUpdateListItemCompletedEventHandler(ByVal sender As Object, ByVal e As AddOrUpdateListItemCompletedEventArgs)

    ''' <summary>
    ''' Adding a view and updating one report differently: this handler gets
    ''' AddViewCompletedEventArgs, while the UpdateView handler near the end gets only the plain
    ''' args.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AddViewCompletedEventHandler(ByVal sender As Object, ByVal e As AddViewCompletedEventArgs)

    ''' <summary>
    ''' AssociateContentTypes, AssociateSiteColumns and AssociateWorkflows each have their own
    ''' delegate and args type. A handler method written for one of them binds only to that one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AssociateContentTypesCompletedEventHandler(ByVal sender As Object, ByVal e As AssociateContentTypesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AssociateSiteColumnsCompletedEventHandler(ByVal sender As Object, ByVal e As AssociateSiteColumnsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub AssociateWorkflowsCompletedEventHandler(ByVal sender As Object, ByVal e As AssociateWorkflowsCompletedEventArgs)

    ''' <summary>
    ''' XmlSerializer sends these members as their names under the SharePoint soap namespace, so
    ''' renaming one changes what the service receives. An unassigned value is 0, which is Site, not
    ''' List.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum AssociationType

        ''' <summary>
        ''' Casting an integer from 0 to 3 to AssociationType gives one of these members. Any other
        ''' integer still casts without error, but it names no member, and XmlSerializer throws an
        ''' InvalidOperationException when asked to write it.
        ''' </summary>
        Site = 0

        List = 1

        ''' <summary>
        ''' SiteContentType and ListContentType repeat the site-then-list order of 0 and 1. This is
        ''' not a flags enum, though, so compare whole values rather than testing bits.
        ''' </summary>
        SiteContentType = 2

        ListContentType = 3
    End Enum

    ''' <summary>
    ''' sender is typed Object in every delegate here. A handler that needs the raising client must
    ''' cast it with DirectCast or TryCast, and TryCast gives Nothing when the type does not match.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub BlockedFileTypesCompletedEventHandler(ByVal sender As Object, ByVal e As BlockedFileTypesCompletedEventArgs)

    ''' <summary>
    ''' Breaking role inheritance, for a list here or a list item below, reports no result to the
    ''' handler. Only e.Error shows whether the call failed.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub BreakRoleInheritanceOfListCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub BreakRoleInheritanceOfListItemCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' CanAssociateWorkflow reports through its own args type, separate from the AssociateWorkflows
    ''' completion above. A check and the association it precedes are two separate asynchronous
    ''' calls, each with its own handler.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CanAssociateWorkflowCompletedEventHandler(ByVal sender As Object, ByVal e As CanAssociateWorkflowCompletedEventArgs)

    ''' <summary>
    ''' An unassigned ConflictType is 0, which is Skip. Code that means to Merge or Replace must set
    ''' the value explicitly. The members are sent by name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum ConflictType

        Skip = 0

        Merge = 1

        ''' <summary>
        ''' Replace = 2 is the highest member. ConflictType has no FlagsAttribute, so Merge Or
        ''' Replace gives 3, which names no member and cannot be written by XmlSerializer.
        ''' </summary>
        Replace = 2
    End Enum

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateAlertsCompletedEventHandler(ByVal sender As Object, ByVal e As CreateAlertsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateContentTypesCompletedEventHandler(ByVal sender As Object, ByVal e As CreateContentTypesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateListColumnCompletedEventHandler(ByVal sender As Object, ByVal e As CreateListColumnCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateListCompletedEventHandler(ByVal sender As Object, ByVal e As CreateListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateSiteCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As CreateSiteCollectionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateSiteColumnCompletedEventHandler(ByVal sender As Object, ByVal e As CreateSiteColumnCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub CreateWebCompletedEventHandler(ByVal sender As Object, ByVal e As CreateWebCompletedEventArgs)

    ''' <summary>
    ''' DoesItemHasUniqueRoleAssignment here and HasUniqueRoleAssignments further down are separate
    ''' delegates with separate args types. A handler for one cannot be bound to the other unless
    ''' its e parameter is typed As Object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub DoesItemHasUniqueRoleAssignmentCompletedEventHandler(ByVal sender As Object, ByVal e As DoesItemHasUniqueRoleAssignmentCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetADsPathCompletedEventHandler(ByVal sender As Object, ByVal e As GetADsPathCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetAlertsCompletedEventHandler(ByVal sender As Object, ByVal e As GetAlertsCompletedEventArgs)

    ''' <summary>
    ''' The three GetAssociatedPermissionFor delegates, for item, list and web, differ only in their
    ''' args type. Each needs its own handler, or one handler whose e is typed As Object.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetAssociatedPermissionForItemCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssociatedPermissionForItemCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetAssociatedPermissionForListCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssociatedPermissionForListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetAssociatedPermissionForWebCompletedEventHandler(ByVal sender As Object, ByVal e As GetAssociatedPermissionForWebCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetBdcFiltersCompletedEventHandler(ByVal sender As Object, ByVal e As GetBdcFiltersCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetBdcSecondaryFieldsCompletedEventHandler(ByVal sender As Object, ByVal e As GetBdcSecondaryFieldsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetContentTypeWorkflowsCompletedEventHandler(ByVal sender As Object, ByVal e As GetContentTypeWorkflowsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetContentTypesCompletedEventHandler(ByVal sender As Object, ByVal e As GetContentTypesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetEncodedPropertyIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetEncodedPropertyIDCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetFeaturesListCompletedEventHandler(ByVal sender As Object, ByVal e As GetFeaturesListCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetGlobalAudiencesCompletedEventHandler(ByVal sender As Object, ByVal e As GetGlobalAudiencesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetHostNameCompletedEventHandler(ByVal sender As Object, ByVal e As GetHostNameCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetListWorkflowsCompletedEventHandler(ByVal sender As Object, ByVal e As GetListWorkflowsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetLobRecordByIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetLobRecordByIDCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetPropertyIDCompletedEventHandler(ByVal sender As Object, ByVal e As GetPropertyIDCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetQuickLinksCompletedEventHandler(ByVal sender As Object, ByVal e As GetQuickLinksCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetSiteCollectionCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteCollectionCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetSiteFeatureIdsCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteFeatureIdsCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetSiteFeaturesCompletedEventHandler(ByVal sender As Object, ByVal e As GetSiteFeaturesCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetTopkLinksCompletedEventHandler(ByVal sender As Object, ByVal e As GetTopkLinksCompletedEventArgs)

    ''' <summary>
    ''' GetWSPDocument and SaveWSPDocument near the end each complete with their own args type, so
    ''' reading a document and saving one are handled by different delegates.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWSPDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As GetWSPDocumentCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWebTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As GetWebTemplateCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub GetWelcomePageUrlCompletedEventHandler(ByVal sender As Object, ByVal e As GetWelcomePageUrlCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub HasUniqueRoleAssignmentsCompletedEventHandler(ByVal sender As Object, ByVal e As HasUniqueRoleAssignmentsCompletedEventArgs)

    ''' <summary>
    ''' MaximumUploadSize and SetMaximumUploadSize use different args types. One method can serve
    ''' both only if its e parameter is typed As Object, which relaxed delegate conversion permits.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub MaximumUploadSizeCompletedEventHandler(ByVal sender As Object, ByVal e As MaximumUploadSizeCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub OverwriteCheckInCompletedEventHandler(ByVal sender As Object, ByVal e As OverwriteCheckInCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub PauseWorkflowsCompletedEventHandler(ByVal sender As Object, ByVal e As PauseWorkflowsCompletedEventArgs)

    ''' <summary>
    ''' RemoveAttachment completes with plain AsyncCompletedEventArgs, as AddAttachment does.
    ''' e.Error reports a failure and e.Cancelled reports a cancelled call, but nothing tells the
    ''' handler which attachment was affected except e.UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub RemoveAttachmentCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub ResumeWorkflowsCompletedEventHandler(ByVal sender As Object, ByVal e As ResumeWorkflowsCompletedEventArgs)

    ''' <summary>
    ''' This is a plain enum, not flags, so it holds exactly one status at a time. An unassigned
    ''' value is 0, which is Approved, not Draft or Pending.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum SPContentApprovalStatusType

        Approved = 0

        Denied = 1

        Pending = 2

        ''' <summary>
        ''' Numeric order here is Approved, Denied, Pending, Draft, Scheduled. A greater-than test
        ''' on these values therefore does not mean a later stage, so compare members for equality.
        ''' </summary>
        Draft = 3

        ''' <summary>
        ''' Scheduled = 4 is the last member, and the values run from 0 to 4 without gaps. A range
        ''' check of 0 to 4 accepts exactly the defined statuses.
        ''' </summary>
        Scheduled = 4
    End Enum

    ''' <summary>
    ''' FlagsAttribute lets these members be combined with Or. Every member is its own bit, so no
    ''' two of them overlap. For example, UpdateSystemDates Or UpdateSystemUsers is 6. XmlSerializer
    ''' writes a combined value as the member names separated by spaces. The value 0 matches no
    ''' member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), _
     System.FlagsAttribute()> _
    Public Enum SPMetadataUpdateType

        ''' <summary>
        ''' UpdateNone is bit 1, not 0, so it combines like any other member. For example,
        ''' UpdateNone Or UpdateApprovalStatus is 17, and HasFlag(UpdateNone) tests only that one
        ''' bit.
        ''' </summary>
        UpdateNone = 1

        UpdateSystemDates = 2

        UpdateSystemUsers = 4

        ''' <summary>
        ''' PersistSystemUsers is bit 8. PersistSystemUsers Or UpdateSystemUsers is 12, and (value
        ''' And 8) &lt;&gt; 0 detects this bit whatever else is set.
        ''' </summary>
        PersistSystemUsers = 8

        ''' <summary>
        ''' UpdateApprovalStatus = 16 is the top bit, so all five members combined are 1 + 2 + 4 + 8
        ''' + 16 = 31. Every valid combination lies between 1 and 31.
        ''' </summary>
        UpdateApprovalStatus = 16
    End Enum

    ''' <summary>
    ''' This is a plain enum, not flags, so only one kind applies at a time. An unassigned value is
    ''' 0, which is Unspecified.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/")> _
    Public Enum SPSystemDateTimeKind

        Unspecified = 0

        Utc = 1

        Local = 2

        ''' <summary>
        ''' The first three values equal System.DateTimeKind's Unspecified, Utc and Local
        ''' numerically. ListItem = 3 has no counterpart there, so casting it to DateTimeKind gives
        ''' an undefined value.
        ''' </summary>
        ListItem = 3
    End Enum

    ''' <summary>
    ''' These are flags, so several dates can be chosen together. All three members combined give 1
    ''' Or 2 Or 4 = 7, sent as their names separated by spaces.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), _
     System.FlagsAttribute()> _
    Public Enum SPSystemDateUpdateType

        UpdateCreated = 1

        UpdateLastModified = 2

        ''' <summary>
        ''' DiscussionLastUpdated alone is 4. UpdateCreated Or DiscussionLastUpdated is 5, which
        ''' leaves the UpdateLastModified bit 2 clear.
        ''' </summary>
        DiscussionLastUpdated = 4
    End Enum

    ''' <summary>
    ''' These are flags. UpdateCreatedBy Or UpdateLastModifiedBy is 3, which selects both user
    ''' fields.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"), _
     System.SerializableAttribute(), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/sharepoint/soap/"), _
     System.FlagsAttribute()> _
    Public Enum SPSystemUserUpdateType

        UpdateCreatedBy = 1

        ''' <summary>
        ''' No member of this enum is 0. An unset SPSystemUserUpdateType has neither bit, so (value
        ''' And 1) and (value And 2) are both 0.
        ''' </summary>
        UpdateLastModifiedBy = 2
    End Enum

    ''' <summary>
    ''' Saving a WSP document completes with SaveWSPDocumentCompletedEventArgs, matching the
    ''' separate args type used by GetWSPDocument above.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub SaveWSPDocumentCompletedEventHandler(ByVal sender As Object, ByVal e As SaveWSPDocumentCompletedEventArgs)

    ''' <summary>
    ''' SetMaximumUploadSize reports through its own args type, separate from the MaximumUploadSize
    ''' read above. Changing the limit and reading it back are therefore two calls with two
    ''' handlers.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub SetMaximumUploadSizeCompletedEventHandler(ByVal sender As Object, ByVal e As SetMaximumUploadSizeCompletedEventArgs)

    ''' <summary>
    ''' The list item and metadata updates below, UpdateListItemByID through UpdateSystemMetadata,
    ''' all complete with plain AsyncCompletedEventArgs. The handler gets no updated item back, only
    ''' Error, Cancelled and UserState.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub UpdateListItemByIDCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub UpdateListItemCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub UpdateListItemSystemMetadataCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' UpdateSystemMetadata and UpdateListItemSystemMetadata have the same parameter list. One
    ''' handler method can be bound to each delegate type separately through AddressOf.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub UpdateSystemMetadataCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' UpdateView, like the list item updates above, returns nothing to its handler. A failed
    ''' update shows only as a non-null e.Error.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub UpdateViewCompletedEventHandler(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)

    ''' <summary>
    ''' e is passed ByVal here, as in every delegate in this namespace. A handler that reassigns e
    ''' changes only its own local reference, not the args object other handlers of the same event
    ''' receive.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")> _
    Public Delegate Sub VerifyCompletedEventHandler(ByVal sender As Object, ByVal e As VerifyCompletedEventArgs)

End Namespace
