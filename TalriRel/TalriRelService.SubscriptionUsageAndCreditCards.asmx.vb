Imports System.Web
Imports System.Web.UI
Imports System.Web.Script.Services
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.ComponentModel

Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports RendaVik.TalriRel.BusinessObjects.Host
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Constants
Imports System.Data.SqlClient

Partial Public Class TalriRelService
	Inherits System.Web.Services.WebService

	''' <summary>
	''' Returns the resources, allocation and usage of one subscription for the caller's company.
	''' PackageType and HostingId arrive as strings and are converted with CInt, so text that is not
	''' a number throws InvalidCastException before any audit entry is written.
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Get list of all subscription resources, allocation and the usage by given package type and subscription identifier")> _
	<SoapHeader("MPHeader")> _
	Public Function GetSubscriptionUsage(PackageType As String, HostingId As String, MailboxResourceType As String) As Hosting.ResourceDetailedInfo()
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' CInt rounds numeric text to the nearest integer, with ties going to even: "12" gives
			' 12 and "2.5" gives 2, while "" or "abc" throw. MailboxResourceType is passed through
			' unconverted.
			Dim lst As Hosting.ResourceDetailedInfo() = Hosting.SubscriptionInfo.GetSubscriptionUsage(MPHeader.CompanyId, CInt(PackageType), CInt(HostingId), MailboxResourceType).ToArray()
			Try
				' The empty Catch swallows logging failures, so the fetched list still reaches the
				' caller.
				Dim message As String = "GetSubscriptionUsage: list of all subscription resources and usage by given subscription fetched successfully."
				Dim wsMessage As String = "GetSubscriptionUsage: list of all subscriptions resources and usage by given subscription fetched successfully. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				' This overload of InsertAuditLog takes an eighth argument, and every call in this
				' file passes Nothing for it.
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			Return lst
		Else
			' Failure path for a missing header or a failed Validate. These entries are typed
			' ResponseType.Exception, where the reseller methods use Failure.
			Try
				Dim message As String = "GetSubscriptionUsage: Error in getting list of all subscriptions resources and usage by given subscription identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetSubscriptionUsage: Error in getting list of all subscriptions resources and usage by given subscription identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			' Uses the InvalidCredentials code, where the reseller methods use
			' API_Credentials_Invalid; the message still leads with the code name and a comma.
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Lists the add-ons sold to one subscription. PackageType and HostingId follow the same CInt
	''' conversion rules as GetSubscriptionUsage.
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Get list of all Addons sold to the specific Subscription by Package Type and Subscription identifier")> _
	<SoapHeader("MPHeader")> _
	Public Function GetSubscriptionAddons(PackageType As String, HostingId As String) As Hosting.AddOnInfo()
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' The header's CompanyId is passed first, so the lookup is made for the caller's
			' company only.
			Dim lst As Hosting.AddOnInfo() = Hosting.SubscriptionInfo.GetSubscriptionAddons(MPHeader.CompanyId, CInt(PackageType), CInt(HostingId)).ToArray()
			Try
				Dim message As String = "GetSubscriptionAddons: list of all subscription addons by given subscription fetched successfully."
				Dim wsMessage As String = "GetSubscriptionAddons: list of all subscription addons by given subscription fetched successfully. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			Return lst
		Else
			Try
				Dim message As String = "GetSubscriptionAddons: Error in getting list of all subscription addons by given subscription identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetSubscriptionAddons: Error in getting list of all subscription addons by given subscription identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			' Same credential fault and Exception-typed audit entry as GetSubscriptionUsage.
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Fetches one sold add-on by its id; SoldAddonId is text converted with CInt, so non-numeric
	''' input throws before any logging.
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Get detailed information of sold Addon by Sold Addon Identifier")> _
	<SoapHeader("MPHeader")> _
	Public Function GetSoldAddonDetail(SoldAddonId As String) As Hosting.AddOnInfo
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' The id is paired with the header's CompanyId, so the detail is looked up within the
			' caller's company.
			Dim result As Hosting.AddOnInfo = Hosting.SubscriptionInfo.GetSoldAddonDetail(MPHeader.CompanyId, CInt(SoldAddonId))
			Try
				Dim message As String = "GetSoldAddonDetail: detailed information of sold Addon by given sold addon identifier fetched successfully."
				Dim wsMessage As String = "GetSoldAddonDetail: detailed information of sold Addon by given sold addon identifier fetched successfully. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			Return result
		Else
			Try
				Dim message As String = "GetSoldAddonDetail: Error in getting detailed information of sold Addon by given sold addon identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetSoldAddonDetail: Error in getting detailed information of sold Addon by given sold addon identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			' Thrown after the failure entry is attempted, as in the other methods of this file.
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Has the same shape as GetSoldAddonDetail, but returns the resource and usage record for a
	''' Lync add-on as a single ResourceDetailedInfo rather than an array.
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Get Sold Addon Resources and Usage by Lync Sold Addon Identifier")> _
	<SoapHeader("MPHeader")> _
	Public Function GetSoldAddonUsageForLync(SoldAddonId As String) As Hosting.ResourceDetailedInfo
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' CInt converts SoldAddonId here too, so "" or non-numeric text throws
			' InvalidCastException.
			Dim result As Hosting.ResourceDetailedInfo = Hosting.SubscriptionInfo.GetSoldAddonUsageForLync(MPHeader.CompanyId, CInt(SoldAddonId))
			Try
				Dim message As String = "GetSoldAddonUsageForLync: Lync sold Addon resources and usage by given sold addon identifier fetched successfully."
				Dim wsMessage As String = "GetSoldAddonUsageForLync: Lync sold Addon resources and usage by given sold addon identifier fetched successfully. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			Return result
		Else
			Try
				Dim message As String = "GetSoldAddonUsageForLync: Error in getting Lync sold Addon resources and usage by given sold addon identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetSoldAddonUsageForLync: Error in getting Lync sold Addon resources and usage by given sold addon identifier. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Changes a subscription's status through ServiceHostingBase.UpdateServiceStatus. The RDS
	''' refusal is returned as a ResponseArguments without an audit entry; every other combination
	''' goes on to the update, and only a missing header or a failed Validate throws.
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Update a subscription status given subscription information and new service action")> _
	<SoapHeader("MPHeader")> _
	Public Function UpdateSubscriptionStatus(HostingId As Integer, ServiceTypeId As Integer, svcAction As Hosting.Constants.ServiceActions, Comments As String, CreditToAccount As Boolean) As ResponseArguments
		If MPHeader IsNot Nothing AndAlso Validate() Then
			'Suspend and unsuspend actions are not supported on RDS hosting
			If ServiceTypeId = Hosting.Constants.ServiceTypes.RDSHosting AndAlso (svcAction = Hosting.Constants.ServiceActions.Suspend OrElse svcAction = Hosting.Constants.ServiceActions.UnSuspend) Then
				' The title joins the action name with " RDS hosting", so Suspend gives "Suspend
				' RDS hosting"; the final False is the response status.
				Return New ResponseArguments(svcAction.ToString() & " RDS hosting", ResponseCodes.OperationNotSupported, "Operation not supported", False)
			Else
				' ServiceTypeId is turned into text for Enum.Parse, which accepts numeric text,
				' and CInt turns the parsed enum back into an Integer: 7 becomes "7", then the
				' ServiceTypes value 7, then 7. EmployeeId, Comments and CreditToAccount pass
				' straight through.
				Dim operationResult = Hosting.ServiceHostingBase.UpdateServiceStatus(MPHeader.CompanyId, HostingId, CInt([Enum].Parse(GetType(Hosting.Constants.ServiceTypes), ServiceTypeId)), svcAction, MPHeader.EmployeeId, Comments, CreditToAccount)
				Try
					Dim message As String = "UpdateSubscriptionStatus: Update subscription status was successful."
					' The description records HostingId, ServiceTypeId and the action name;
					' Comments and CreditToAccount are not logged.
					Dim wsMessage As String = "UpdateSubscriptionStatus: Update subscription status was successful. Parameters: " & "HostingId=" & CStr(HostingId) & ", ServiceTypeId=" & CStr(ServiceTypeId) & ", ServiceAction=" & svcAction.ToString() & ", CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
					SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.Update, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
				Catch ex As Exception
				End Try
				' Whatever UpdateServiceStatus returned is handed back unchanged once the audit
				' attempt is done.
				Return operationResult
			End If

		Else
			Try
				Dim message As String = "UpdateSubscriptionStatus: Error in updating subscription status. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "UpdateSubscriptionStatus: Error in updating subscription status. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.Hosting, EventItem.Update, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

#Region "Credit Cards"

	''' <summary>
	''' Public Web-Method to retrieve list of credit card types
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of credit card types")> _
	<SoapHeader("MPHeader")> _
	Public Function GetCreditCardTypes() As CreditCardTypes()
		' The header check comes first; on failure, an Exception-typed entry under
		' EventGroup.CreditCard is attempted and the call throws.
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' Card types are fetched per company, so the list can differ between callers.
			Dim lst As CreditCardTypes() = CreditCardTypes.GetList(MPHeader.CompanyId).ToArray
			Try
				Dim message As String = "GetCreditCardTypes: Retrieve list of credit card types was successful."
				Dim wsMessage As String = "GetCreditCardTypes: Retrieve list of credit card types was successful. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			Return lst
		Else
			Try
				Dim message As String = "GetCreditCardTypes: Error in retrieving list of credit card types. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetCreditCardTypes: Error in retrieving list of credit card types. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Public Web-Method to save credit card profile
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Public Web-Method to save credit card profile")> _
	<SoapHeader("MPHeader")> _
	Public Function SaveCreditCard(CardId As Integer, cardInfo As CreditCardInfo) As ResponseArguments
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' Context.Request.UserHostAddress supplies the requesting client's IP address to
			' SaveCreditCard, along with CardId, the header's company and employee ids, and
			' cardInfo as received.
			Dim operationResult As ResponseArguments = CreditCardInfo.SaveCreditCard(CardId, MPHeader.CompanyId, MPHeader.EmployeeId, Context.Request.UserHostAddress, cardInfo)

			Try
				Dim message As String = "SaveCreditCard: Credit card profile added successfully."
				' The entry always says "added" and records CardId, but no details from cardInfo.
				Dim wsMessage As String = "SaveCreditCard: Credit card profile added successfully. Parameters: " & "CardId=" & CStr(CardId) & ", CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.Add, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			' The ResponseArguments from SaveCreditCard is returned as it is, whatever its status.
			Return operationResult
		Else
			Try
				Dim message As String = "SaveCreditCard: Error in adding credit card profile. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "SaveCreditCard: Error in adding credit card profile. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.Add, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Public Web-Method to retrieve list of credit card profiles
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of credit card profiles")> _
	<SoapHeader("MPHeader")> _
	Public Function GetFilteredCreditCards(FC As CreditCardInfo.FilterCreteria) As CreditCardInfo()
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' The client's FilterCreteria goes straight to CreditCardInfo.GetList, combined with
			' the header's CompanyId.
			Dim lst As CreditCardInfo() = CreditCardInfo.GetList(MPHeader.CompanyId, FC).ToArray

			Try
				Dim message As String = "GetFilteredCreditCards: List of all Credit card profiles of current company as per filtered criteria fetched successfully."
				Dim wsMessage As String = "GetFilteredCreditCards: List of all Credit card profiles of current company as per filtered criteria fetched successfully. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			Return lst
		Else
			Try
				Dim message As String = "GetFilteredCreditCards: Error in getting List of all Credit card profiles of current company as per filtered criteria. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetFilteredCreditCards: Error in getting List of all Credit card profiles of current company as per filtered criteria. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			' Same credential fault as the other credit card methods.
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

	''' <summary>
	''' Public Web-Method to retrieve list of credit card profiles
	''' </summary>
	<WebMethod(EnableSession:=True, Description:="Public Web-Method to retrieve list of credit card profiles")> _
	<SoapHeader("MPHeader")> _
	Public Function GetAllCreditCards() As CreditCardInfo()
		If MPHeader IsNot Nothing AndAlso Validate() Then
			' A freshly constructed FilterCreteria carries whatever defaults that type sets; that
			' is the only difference from GetFilteredCreditCards, since both go through
			' CreditCardInfo.GetList.
			Dim lst As CreditCardInfo() = CreditCardInfo.GetList(MPHeader.CompanyId, New CreditCardInfo.FilterCreteria).ToArray

			Try
				Dim message As String = "GetAllCreditCards: List of all Credit card profiles of current company fetched successfully."
				Dim wsMessage As String = "GetAllCreditCards: List of all Credit card profiles of current company fetched successfully. Parameters: " & "CompanyId=" & CStr(MPHeader.CompanyId) & ", EmployeeId=" & CStr(MPHeader.EmployeeId) & ", APIUserName=" & MPHeader.UserName
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.List, message, wsMessage, ResponseType.Success, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			Return lst
		Else
			Try
				Dim message As String = "GetAllCreditCards: Error in getting List of all Credit card profiles of current company. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				Dim wsMessage As String = "GetAllCreditCards: Error in getting List of all Credit card profiles of current company. Parameters: " & "Reason=" & ResponseCodes.InvalidCredentials.ToString & " Invalid API credentials or client IP or API status is disabled."
				SystemSettings.InsertAuditLog(Date.Now, EventGroup.CreditCard, EventItem.List, message, wsMessage, ResponseType.Exception, Me.AuditAccount, Nothing)
			Catch ex As Exception
			End Try

			' Thrown after the failure entry is attempted, with the InvalidCredentials code
			' leading the message.
			Throw New AuthenticationException(ResponseCodes.InvalidCredentials.ToString() & ", Invalid API credentials or client IP or API status is disabled.")
		End If
	End Function

#End Region

End Class
