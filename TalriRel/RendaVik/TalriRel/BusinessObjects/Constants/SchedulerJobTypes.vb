Namespace RendaVik.TalriRel.BusinessObjects.Constants

    ''' <summary>
    ''' The action type ids of the scheduler's jobs, stored with each job and turned into its text by
    ''' Helper.Get…JobResourceText. Each service (package type) numbers its jobs on its own, so the
    ''' same id means different jobs in different services.
    ''' </summary>
    Public Module SchedulerJobTypes

#Region "Lync"

        ' Skype for Business (Lync) jobs, package type 18 (Helper.GetLyncJobResourceText). 12 is an
        ' older job id the texts still name by number, so it is left out.
        Public Const Scheduler_Lync_Sync_User As Integer = 1
        ''' <summary>
        ''' Add_User has the value 2 here and in the CRM, SharePoint and Exchange regions too, so
        ''' only the job's package type (18 for these) tells which add it is. These are public Const
        ''' values, so other assemblies compile the number into their own code, and changing one
        ''' here changes nothing in them until they are rebuilt.
        ''' </summary>
        Public Const Scheduler_Lync_Add_User As Integer = 2
        Public Const Scheduler_Lync_Update_User As Integer = 3
        Public Const Scheduler_Lync_Enable_Users As Integer = 4
        Public Const Scheduler_Lync_Disable_Users As Integer = 5
        Public Const Scheduler_Lync_PreSend_User As Integer = 6
        ''' <summary>
        ''' The password-change pre-send is a separate id (7), one above the plain pre-send (6). A
        ''' Lync job stored as 7 is not a plain pre-send, although 7 is the remove-user id in the
        ''' CRM and SharePoint regions.
        ''' </summary>
        Public Const Scheduler_Lync_PreSend_User_Password_Change As Integer = 7
        Public Const Scheduler_Lync_Reset_Password As Integer = 8
        Public Const Scheduler_Lync_Remove_User As Integer = 9
        Public Const Scheduler_Lync_Set_SfB_Permissions As Integer = 10
        Public Const Scheduler_Lync_Release_SfB_Permissions As Integer = 11
        Public Const Scheduler_Lync_Sync_SfB_Users As Integer = 13
        Public Const Scheduler_Lync_Update_PhoneNumber As Integer = 14
        ''' <summary>
        ''' 15 is the highest Lync id, so 16 is the lowest value above every id in this region.
        ''' </summary>
        Public Const Scheduler_Lync_Update_LineUri As Integer = 15

#End Region

#Region "CRM"

        ' Dynamics CRM jobs, package type 14 (Helper.GetCRMJobResourceText).
        Public Const Scheduler_CRM_Sync_User As Integer = 1
        ''' <summary>
        ''' The CRM ids 1 to 7 carry the same values and names as the SharePoint ids 1 to 7, so a
        ''' stored CRM job and a stored SharePoint job with equal ids differ only in package type
        ''' (14 against 17).
        ''' </summary>
        Public Const Scheduler_CRM_Add_User As Integer = 2
        Public Const Scheduler_CRM_Update_User As Integer = 3
        Public Const Scheduler_CRM_Enable_Users As Integer = 4
        Public Const Scheduler_CRM_Disable_Users As Integer = 5
        Public Const Scheduler_CRM_PreSend_User As Integer = 6
        Public Const Scheduler_CRM_Remove_User As Integer = 7
        ''' <summary>
        ''' Remove_ER (8) has no SharePoint counterpart and is the highest CRM id.
        ''' </summary>
        Public Const Scheduler_CRM_Remove_ER As Integer = 8

#End Region

#Region "SharePoint"

        ' SharePoint jobs, package type 17 (Helper.GetSharePointJobResourceText).
        Public Const Scheduler_SharePoint_Sync_User As Integer = 1
        Public Const Scheduler_SharePoint_Add_User As Integer = 2
        Public Const Scheduler_SharePoint_Update_User As Integer = 3
        Public Const Scheduler_SharePoint_Enable_Users As Integer = 4
        Public Const Scheduler_SharePoint_Disable_Users As Integer = 5
        Public Const Scheduler_SharePoint_PreSend_User As Integer = 6
        ''' <summary>
        ''' SharePoint stops at 7, so an id of 8 on a SharePoint job matches none of these
        ''' constants.
        ''' </summary>
        Public Const Scheduler_SharePoint_Remove_User As Integer = 7

#End Region

#Region "VPS"

        ' Virtual server jobs, package type 19 (Helper.GetVPSJobResourceText).
        Public Const Scheduler_VPS_Sync_Server As Integer = 1
        ''' <summary>
        ''' These ids number scheduler jobs only; they are not VPSGroupActionTypes values. There, 2
        ''' is DeleteVM and the server-mapping group action is 4, so a mapping job and a mapping
        ''' group action carry different numbers.
        ''' </summary>
        Public Const Scheduler_VPS_Save_VMware_Mapping As Integer = 2

#End Region

#Region "SIP"

        ' SIP hosting jobs, package type 24 (Helper.GetSIPJobResourceText): phone extensions assigned
        ' from the panel and those assigned by directory synchronisation.
        Public Const Scheduler_UserPhoneExt_Add_User As Integer = 1
        Public Const Scheduler_UserPhoneExt_Update_User As Integer = 2
        Public Const Scheduler_UserPhoneExt_Remove_User As Integer = 3
        ''' <summary>
        ''' The directory-synchronisation ids repeat the panel ids' add, update, remove order three
        ''' higher: panel update 2 pairs with directory-synchronisation update 5.
        ''' </summary>
        Public Const Scheduler_DirSynch_Add_User As Integer = 4
        Public Const Scheduler_DirSynch_Update_User As Integer = 5
        Public Const Scheduler_DirSynch_Remove_User As Integer = 6

#End Region

#Region "Exchange"

        ' Exchange jobs, package type 16 (Helper.GetExchangeJobResourceText). The ids the panel writes
        ' as numbers keep them: 7, 14, 15 and 21 add and remove distribution-list members, 53 and 63 are
        ' the PST export and import (the PST job table's JobType); 58, 59, 80 and 81 (other list
        ' members) and 46, 47, 48 and 62 (older ids the texts name by number) are left out.
        Public Const Scheduler_Exchange_Sync_User As Integer = 1
        ''' <summary>
        ''' As in the other regions, Exchange restarts at 1, so Add_User's 2 equals the Lync, CRM
        ''' and SharePoint add-user ids; only package type 16 sets it apart.
        ''' </summary>
        Public Const Scheduler_Exchange_Add_User As Integer = 2
        Public Const Scheduler_Exchange_Update_User As Integer = 3
        Public Const Scheduler_Exchange_Enable_Users As Integer = 4
        Public Const Scheduler_Exchange_Disable_Users As Integer = 5
        Public Const Scheduler_Exchange_Send_ExchangeCredentials As Integer = 6
        Public Const Scheduler_Exchange_Add_DistributionGroup_Member As Integer = 7
        Public Const Scheduler_Exchange_PreSend_User As Integer = 8
        ''' <summary>
        ''' UpdateUser (9) and Update_User (3) are two ids whose names differ only by an underscore,
        ''' so always go by the value when matching a stored job.
        ''' </summary>
        Public Const Scheduler_Exchange_UpdateUser As Integer = 9
        Public Const Scheduler_Exchange_Update_Mailbox As Integer = 10
        Public Const Scheduler_Exchange_Add_Mailbox As Integer = 11
        Public Const Scheduler_Exchange_Sync_Mailboxes As Integer = 12
        Public Const Scheduler_Exchange_Set_Mailbox_Archive As Integer = 13
        Public Const Scheduler_Exchange_Add_Contact_Member_to_Distribution_List As Integer = 14
        Public Const Scheduler_Exchange_Add_DL_Member_to_Distribution_List As Integer = 15
        Public Const Scheduler_Exchange_Set_Mailbox_Quota As Integer = 16
        Public Const Scheduler_Exchange_Set_CAS_Mailbox As Integer = 17
        Public Const Scheduler_Exchange_Set_MailboxRegionalConfiguration As Integer = 18
        Public Const Scheduler_Exchange_Set_MailboxUMSettings As Integer = 19
        Public Const Scheduler_Exchange_Sync_Mailbox As Integer = 20
        ''' <summary>
        ''' Removing a distribution-group member is 21, not the add id 7 plus one, so add and remove
        ''' ids here cannot be derived from each other.
        ''' </summary>
        Public Const Scheduler_Exchange_Remove_DistributionGroup_Member As Integer = 21
        Public Const Scheduler_Exchange_Remove_Mailbox As Integer = 22
        Public Const Scheduler_Exchange_Sync_ResourceMailbox As Integer = 23
        Public Const Scheduler_Exchange_Create_User_Group As Integer = 24
        Public Const Scheduler_Exchange_Update_User_Group As Integer = 25
        Public Const Scheduler_Exchange_Add_User_Group_Member As Integer = 26
        Public Const Scheduler_Exchange_Remove_User_Group_Member As Integer = 27
        Public Const Scheduler_Exchange_Sync_User_Groups As Integer = 28
        Public Const Scheduler_Exchange_Sync_Contacts As Integer = 29
        Public Const Scheduler_Exchange_Add_Contact As Integer = 30
        Public Const Scheduler_Exchange_Remove_Contact As Integer = 31
        Public Const Scheduler_Exchange_Update_Contact As Integer = 32
        Public Const Scheduler_Exchange_Set_CalendarProcessing As Integer = 33
        Public Const Scheduler_Exchange_Set_MailboxFolderPermission As Integer = 34
        Public Const Scheduler_Exchange_Set_MailboxPermission As Integer = 35
        Public Const Scheduler_Exchange_Set_MailboxSendAs As Integer = 36
        Public Const Scheduler_Exchange_Set_MailboxFullAccess As Integer = 37
        Public Const Scheduler_Exchange_Set_OOFMailboxSetting As Integer = 38
        Public Const Scheduler_Exchange_Set_GroupOOFMailboxSetting As Integer = 39
        Public Const Scheduler_Exchange_Set_CASMailboxPop3Imap4 As Integer = 40
        Public Const Scheduler_Exchange_Set_MailboxContentConfig As Integer = 41
        Public Const Scheduler_Exchange_Set_CASMailboxEmailAddress As Integer = 42
        Public Const Scheduler_Exchange_Set_SendAsPermission As Integer = 43
        Public Const Scheduler_Exchange_Remove_SendAsPermission As Integer = 44
        Public Const Scheduler_Exchange_Update_DistributionGroup As Integer = 45
        Public Const Scheduler_Exchange_Set_MailboxAutoReplyConfiguration As Integer = 49
        Public Const Scheduler_Exchange_Set_CalendarFolderPermission As Integer = 50
        Public Const Scheduler_Exchange_Set_DistributionGroup As Integer = 51
        Public Const Scheduler_Exchange_Enable_InPlaceHold_Mailbox As Integer = 52
        Public Const Scheduler_Exchange_Export_Mailbox_PST As Integer = 53
        ''' <summary>
        ''' In-place hold is enabled with 52 and disabled with 54, with the PST export's 53 between
        ''' them.
        ''' </summary>
        Public Const Scheduler_Exchange_Disable_InPlaceHold_Mailbox As Integer = 54
        Public Const Scheduler_Exchange_Set_Calendar_BookingOptions As Integer = 55
        Public Const Scheduler_Exchange_Update_DistributionList_Member As Integer = 56
        Public Const Scheduler_Exchange_Enable_Mailbox_Audit As Integer = 57
        ''' <summary>
        ''' Audit disable (60) is three above enable (57), because 58 and 59 are skipped, so enable
        ''' and disable ids in this region are not adjacent.
        ''' </summary>
        Public Const Scheduler_Exchange_Disable_Mailbox_Audit As Integer = 60
        Public Const Scheduler_Exchange_Add_SOB_to_DL As Integer = 61
        Public Const Scheduler_Exchange_Import_Mailbox_PST As Integer = 63
        ''' <summary>
        ''' Adding a send-on-behalf to a list is 61 and removing it is 64, with 62 and 63 between
        ''' them.
        ''' </summary>
        Public Const Scheduler_Exchange_Remove_SOB_from_DL As Integer = 64
        Public Const Scheduler_Exchange_Soft_Delete_Mailbox As Integer = 65
        ''' <summary>
        ''' The restore of a soft-deleted mailbox (66) is one above the soft delete (65), one of the
        ''' few paired actions in this region with adjacent ids.
        ''' </summary>
        Public Const Scheduler_Exchange_Restore_Soft_Deleted_Mailbox As Integer = 66
        Public Const Scheduler_Exchange_UpdateMembers_Using_CSV As Integer = 67
        Public Const Scheduler_Exchange_Connect_Mailbox As Integer = 68
        Public Const Scheduler_Exchange_Convert_MailboxType As Integer = 69
        ''' <summary>
        ''' 70 is the highest Exchange id, so 71 is the lowest value above every id in this region;
        ''' the lower values skipped here still count as taken.
        ''' </summary>
        Public Const Scheduler_Exchange_Set_OWAMailboxPolicy As Integer = 70

#End Region

    End Module

End Namespace
