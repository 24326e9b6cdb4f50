' Exposes Skype for Business management over SOAP. Each web method checks the MPHeader SOAP header
' with Validate, builds a LyncManagement for the header's CompanyId and the requested HostingId,
' makes one call on it, writes an audit entry and returns the result. Methods that change data
' (setting sold add-on policies, adding a user) first pass their input object through SanitizeObj.
' They report every outcome, including authentication failure and caught exceptions, as a
' ResponseArguments with a response code. Methods that only read return the data directly, so they
' signal authentication failure by throwing AuthenticationException and let other exceptions reach
' the caller. Every audit write sits in an empty Try/Catch, so a logging failure never changes
' what the caller receives.
Imports System.Collections.Generic
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Web
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports RendaVik.TalriRel.DataModels.OCS
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.DBCore
Imports Newtonsoft.Json
Imports RendaVik.TalriRel.BusinessObjects.Constants
Imports Utility = RendaVik.TalriRel.Utility



    Partial Class TalriRelService
        Inherits System.Web.Services.WebService

#Region "Skype for Business"

#Region "Skype for Business Sold Addon Management API's"

        ''' <summary>
        ''' Public Web-Method to set the policies of a sold Add-On on Skype4B Service
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Set Skype4B Sold Addon Policies")>
        <SoapHeader("MPHeader")>
        Public Function SetLyncSoldAddonPolicies(ByVal HostingId As Integer, ByVal SoldAddonId As Integer, ByVal Policies As Hosting.ServiceMangement.Policies) As ResponseArguments

            ' Sanitizing runs before the authentication check and outside the Try, so it happens
            ' on every request, and an exception from it or from the CType cast is not turned into
            ' a response code. The rest of the method works on the object returned here, not on
            ' the one the caller sent.
            Policies = CType(Utility.Utility.SanitizeObj(Policies), Hosting.ServiceMangement.Policies)

            ' OrElse short-circuits, so Validate is only called when a header was supplied; a
            ' missing header and a failed validation take the same denial path.
            If MPHeader Is Nothing OrElse Not Validate() Then

                Try
                    ' This audit entry is built only from fixed text and never reads MPHeader
                    ' fields, which matters because MPHeader may be Nothing here; the empty Catch
                    ' keeps a logging error from replacing the denial response.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.ServiceOCS, Utility.Constants.EventItem.Update, _
                        "SetLyncSoldAddonPolicies: Error while updating Skype4B Add-On policies. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                        " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", "SetLyncSoldAddonPolicies: Error while updating Skype4B Add-On policies. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                        " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try

                ' Authentication failure is returned as data rather than thrown, with status
                ' False, so callers of this method get a ResponseArguments even when denied. This
                ' early return also skips the failure audit at the end of the method, since the
                ' denial was already logged above.
                Return New ResponseArguments("Set Sold Addon Policies", ResponseCodes.AuthenticationDenied, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            End If

            ' Not assigned here; every path through the Try below assigns it, either on success or
            ' in one of the catches, the last of which takes any Exception.
            Dim objResp As ResponseArguments

            ' Constructing LyncManagement inside the Try means errors from the constructor, as
            ' well as from SetSoldAddonPolicies, are mapped to response codes instead of reaching
            ' the caller as faults.
            Try

                ' The company id is taken from the validated header while HostingId comes from the
                ' request, and both scope this LyncManagement instance.
                Dim objOCS As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
                objOCS.SetSoldAddonPolicies(SoldAddonId, Policies)

                ' Return success response
                objResp = New ResponseArguments("Set Sold Addon Policies", ResponseCodes.Success, "Operation was successfull.", True)
                ' The success audit has its own empty Catch so that a logging error cannot fall
                ' into the outer catches and turn a completed update into a SystemError response.
                Try

                    ' Only the ids and the header identity are written to the audit detail; the
                    ' policy values themselves are not logged.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.ServiceOCS, Utility.Constants.EventItem.Update, _
                                            "SetLyncSoldAddonPolicies: Skype4B Add-On policies updated successfully.", _
                                            "SetLyncSoldAddonPolicies: Skype4B Add-On policies updated successfully. Parameters: " & _
                                            "HostingId=" & HostingId & ", " & _
                                            "SoldAddonId=" & SoldAddonId & ", " & _
                                            "CompanyId=" & MPHeader.CompanyId & ", " & _
                                            "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                                            "APIUserName=" & MPHeader.UserName, _
                                            Utility.Constants.ResponseType.Success, AuditAccount)
                Catch
                End Try

            Catch ex As ArgumentNullException
                ' Catch order matters: ArgumentNullException and ArgumentOutOfRangeException both
                ' derive from ArgumentException, so they must be caught before it or their
                ' handlers would never run. A null argument maps to InvalidData, with the
                ' exception message passed through to the caller.
                objResp = New ResponseArguments("Set Sold Addon Policies", ResponseCodes.InvalidData, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                ' Out-of-range values are reported as InvalidLogic, the same code used for a
                ' general ArgumentException below.
                objResp = New ResponseArguments("Set Sold Addon Policies", ResponseCodes.InvalidLogic, ex.Message, False)
            Catch ex As ArgumentException
                objResp = New ResponseArguments("Set Sold Addon Policies", ResponseCodes.InvalidLogic, ex.Message, False)
            Catch ex As Exception
                ' Any other exception becomes SystemError, and its message is returned to the
                ' caller unchanged.
                objResp = New ResponseArguments("Set Sold Addon Policies", ResponseCodes.SystemError, ex.Message, False)
            End Try

            ' Success is built with ResponseCodes.Success and status True, and every catch builds
            ' a non-Success code with status False, so this test is true only when one of the
            ' catches ran.
            If objResp.ResponseCode <> ResponseCodes.Success Or Not objResp.ResponseStatus Then
                Try
                    ' Reading MPHeader fields is valid here because the denial path returned
                    ' earlier, so the header is known to be present.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.ServiceOCS, Utility.Constants.EventItem.Update, _
                                            "SetLyncSoldAddonPolicies: Error while updating Skype4B Add-On policies. Parameters: Reason=" & objResp.ResponseCode.ToString & _
                                            " " & objResp.ResponseMessage, _
                                            "SetLyncSoldAddonPolicies: Error while updating Skype4B Add-On policies. Parameters: " & _
                                            "HostingId=" & HostingId & ", " & _
                                            "SoldAddonId=" & SoldAddonId & ", " & _
                                            "Reason=" & objResp.ResponseCode.ToString & " " & objResp.ResponseMessage & ", " & _
                                            "CompanyId=" & MPHeader.CompanyId & ", " & _
                                            "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                                            "APIUserName=" & MPHeader.UserName, _
                                            Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try
            End If

            Return objResp

        End Function

#End Region

#Region "Skype for Business User New Assignment API's"

        ''' <summary>
        ''' Public Web-Method to Get Package and Addons for New User Assignment
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Package and Addon IDs for New User")>
        <SoapHeaderAttribute("MPHeader")>
        Public Function GetLyncPackageAndAddonsForNewUserAssignment(ByVal HostingId As Integer) As List(Of Hosting.ServiceMangement.PlanAndAddons)
            ' Same header check as the update methods, but this method returns a list rather than
            ' a ResponseArguments, so denial is reported by throwing.
            If MPHeader Is Nothing OrElse Not Validate() Then

                Try
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.View, _
                            "GetLyncPackageAndAddonsForNewUserAssignment: Error while getting Skype4B Package And Addons For New User Assignment. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", "GetLyncPackageAndAddonsForNewUserAssignment: Error while getting Skype4B Package And Addons For New User Assignment. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try

                ' Thrown after the audit attempt; ASMX turns an unhandled exception into a SOAP
                ' fault, so the caller sees the AuthenticationDenied text in the fault message.
                Throw New AuthenticationException(ResponseCodes.AuthenticationDenied.ToString & ", Invalid API credentials or client IP or API status is disabled.")
            End If

            ' Construction and the fetch below sit outside any Try, so their exceptions are not
            ' audited as failures here and propagate to the caller; this method only writes the
            ' denial and success audits.
            Dim objOCS As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)

            ' The list is returned exactly as LyncManagement produces it; this method neither
            ' filters it nor checks it for Nothing.
            Dim objPlanAndAddons As List(Of Hosting.ServiceMangement.PlanAndAddons) = objOCS.GetPackageAndAddonsForNewUserAssignment

            Try
                ' The audit is written only after the fetch returned, so a logged success means
                ' the data was obtained; the empty Catch keeps a logging error from discarding
                ' that data.
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.View, _
                       "GetLyncPackageAndAddonsForNewUserAssignment: Skype4B Package And Addons For New User Assignment fetched successfully.", _
                       "GetLyncPackageAndAddonsForNewUserAssignment: Skype4B Package And Addons For New User Assignment fetched successfully. Parameters: " & _
                       "HostingId=" & HostingId & ", " & _
                       "CompanyId=" & MPHeader.CompanyId & ", " & _
                       "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                       "APIUserName=" & MPHeader.UserName _
                        , Utility.Constants.ResponseType.Success, AuditAccount)
            Catch
            End Try

            Return objPlanAndAddons
        End Function

        ''' <summary>
        ''' Public Web-Method to Get Phone Numbers
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Available Skype4B Phone Numbers for New User")>
        <SoapHeaderAttribute("MPHeader")>
        Public Function GetLyncPhoneNumbersForAssignment(ByVal HostingId As Integer) As List(Of OCSPhoneNumber)
            ' Same pattern as GetLyncPackageAndAddonsForNewUserAssignment, but both audit entries
            ' use the OCSPhone event group instead of User.
            If MPHeader Is Nothing OrElse Not Validate() Then

                Try
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.OCSPhone, Utility.Constants.EventItem.View, _
                            "GetLyncPhoneNumbersForAssignment: Error while getting Skype4B Phone numbers for Assignment. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", "GetLyncPhoneNumbersForAssignment: Error while getting Skype4B Phone numbers for Assignment. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try

                Throw New AuthenticationException(ResponseCodes.AuthenticationDenied.ToString & ", Invalid API credentials or client IP or API status is disabled.")
            End If

            Dim objOCS As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)

            ' As with the other reads, an exception from this call reaches the caller without a
            ' failure audit entry.
            Dim objPhoneNoList As List(Of OCSPhoneNumber) = objOCS.GetPhoneNumbersForAssignment()

            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.OCSPhone, Utility.Constants.EventItem.View, _
                       "GetLyncPhoneNumbersForAssignment: Skype4B Phone numbers for Assignment fetched successfully.", _
                       "GetLyncPhoneNumbersForAssignment: Skype4B Phone numbers For Assignment fetched successfully. Parameters: " & _
                       "HostingId=" & HostingId & ", " & _
                       "CompanyId=" & MPHeader.CompanyId & ", " & _
                       "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                       "APIUserName=" & MPHeader.UserName _
                        , Utility.Constants.ResponseType.Success, AuditAccount)
            Catch
            End Try

            Return objPhoneNoList
        End Function

#End Region

#Region "Skype for Business User API's"

        ''' <summary>
        ''' Public Web-Method to Get Skype4B Users Summary
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B Users Summary")>
        <SoapHeaderAttribute("MPHeader")>
        Public Function GetLyncUsers(ByVal HostingId As Integer) As List(Of Hosting.ServiceMangement.LyncUserSummary)
            ' Denial is audited under the User group with the View item, then thrown like the
            ' other read methods.
            If MPHeader Is Nothing OrElse Not Validate() Then

                Try
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.View, _
                            "GetLyncUsers: Error while getting Skype4B users of current subscription. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", "GetLyncUsers: Error while getting Skype4B users of current subscription. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try

                Throw New AuthenticationException(ResponseCodes.AuthenticationDenied.ToString & ", Invalid API credentials or client IP or API status is disabled.")
            End If

            Dim objOCS As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)

            ' The summary list is returned as GetUsers produces it; the audit records the ids used
            ' for the query, not how many users came back.
            Dim objListLyncUserSum As List(Of Hosting.ServiceMangement.LyncUserSummary) = objOCS.GetUsers()

            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.View, _
                       "GetLyncUsers: Skype4B users of current subscription fetched successfully.", _
                       "GetLyncUsers: Skype4B users of current subscription fetched successfully. Parameters: " & _
                       "HostingId=" & HostingId & ", " & _
                       "CompanyId=" & MPHeader.CompanyId & ", " & _
                       "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                       "APIUserName=" & MPHeader.UserName _
                        , Utility.Constants.ResponseType.Success, AuditAccount)
            Catch
            End Try

            Return objListLyncUserSum
        End Function

        ''' <summary>
        ''' Public Web-Method to Get Skype4B User Detail
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Get Skype4B User Detail")>
        <SoapHeaderAttribute("MPHeader")>
        Public Function GetLyncUser(ByVal HostingId As Integer, ByVal LyncUserId As Integer) As Hosting.ServiceMangement.LyncUser
            If MPHeader Is Nothing OrElse Not Validate() Then

                Try
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.View, _
                            "GetLyncUser: Error while getting Skype4B user from current subscription. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", "GetLyncUser: Error while getting Skype4B user from current subscription. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try

                Throw New AuthenticationException(ResponseCodes.AuthenticationDenied.ToString & ", Invalid API credentials or client IP or API status is disabled.")
            End If

            Dim objOCS As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)

            ' LyncUserId is passed unchecked to GetUser and its result is handed back as is; the
            ' success audit records the requested LyncUserId alongside the header identity.
            Dim objLyncUser As Hosting.ServiceMangement.LyncUser = objOCS.GetUser(LyncUserId)

            Try
                SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.View, _
                       "GetLyncUser: Skype4B user from current subscription fetched successfully.", _
                       "GetLyncUser: Skype4B user from current subscription fetched successfully. Parameters: " & _
                       "HostingId=" & HostingId & ", " & _
                       "LyncUserId=" & LyncUserId & ", " & _
                       "CompanyId=" & MPHeader.CompanyId & ", " & _
                       "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                       "APIUserName=" & MPHeader.UserName _
                        , Utility.Constants.ResponseType.Success, AuditAccount)
            Catch
            End Try

            Return objLyncUser
        End Function

        ''' <summary>
        ''' Public Web-Method to Add Skype4B User
        ''' </summary>
        <WebMethod(EnableSession:=True, Description:=" Public Web-Method to Add Skype4B User")>
        <SoapHeaderAttribute("MPHeader")>
        Public Function AddLyncUser(ByVal HostingId As Integer, ByVal LUser As Hosting.ServiceMangement.LyncUser) As ResponseArguments

            ' As in SetLyncSoldAddonPolicies, the user object is sanitized before authentication
            ' and outside the Try, and the returned object is the one passed to AddLyncUser.
            LUser = CType(Utility.Utility.SanitizeObj(LUser), Hosting.ServiceMangement.LyncUser)

            If MPHeader Is Nothing OrElse Not Validate() Then

                Try
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.Create, _
                            "AddLyncUser: Error while adding Skype4B user in current subscription. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", "AddLyncUser: Error while adding Skype4B user in current subscription. Parameters: Reason=" & ResponseCodes.AuthenticationDenied.ToString & _
                            " " & "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try

                ' Denial returns status False with AuthenticationDenied, so the caller gets a
                ' response object rather than a SOAP fault.
                Return New ResponseArguments("Add Lync User", ResponseCodes.AuthenticationDenied, "Authentication failed to process the request, Invalid API credentials or client IP or API status is disabled.", False)
            End If

            Dim objResp As ResponseArguments

            ' The LyncManagement construction and the AddLyncUser call are both inside the Try, so
            ' any failure in either becomes a ResponseArguments below.
            Try

                ' UserId is the id AddLyncUser returns. For example, a returned 42 produces a
                ' message ending "ID: 42" and the string "42" as the fifth argument of the success
                ' response, giving callers the id apart from the message text.
                Dim objUserMgmt As New Hosting.ServiceMangement.LyncManagement(MPHeader.CompanyId, HostingId)
                ' Add Skype4B user in the system
                Dim UserId As Integer = objUserMgmt.AddLyncUser(LUser)

                ' Return success response
                objResp = New ResponseArguments("Add Skype4B User", ResponseCodes.Success, _
                                   "Operation was successfull. Skype4B User added with ID: " & UserId.ToString, True, UserId.ToString)
                ' Logging is isolated so that a failed audit cannot reach the outer catches and
                ' report an added user as a SystemError.
                Try

                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.Create, _
                                            "AddLyncUser: Skype4B user added in current subscription successfully.", _
                                            "AddLyncUser: Skype4B user added in current subscription successfully. Parameters: " & _
                                            "HostingId=" & HostingId & ", " & _
                                            "LyncUserId=" & UserId & ", " & _
                                            "CompanyId=" & MPHeader.CompanyId & ", " & _
                                            "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                                            "APIUserName=" & MPHeader.UserName, _
                                            Utility.Constants.ResponseType.Success, AuditAccount)
                Catch
                End Try

            Catch ex As ArgumentNullException
                ' Same exception-to-code mapping as SetLyncSoldAddonPolicies, again with the more
                ' specific ArgumentException subclasses caught first.
                objResp = New ResponseArguments("Add Skype4B User", ResponseCodes.InvalidData, ex.Message, False)
            Catch ex As ArgumentOutOfRangeException
                objResp = New ResponseArguments("Add Skype4B User", ResponseCodes.InvalidLogic, ex.Message, False)
            Catch ex As ArgumentException
                objResp = New ResponseArguments("Add Skype4B User", ResponseCodes.InvalidLogic, ex.Message, False)
            Catch ex As Exception
                ' This catch-all makes sure objResp is assigned before the check below.
                objResp = New ResponseArguments("Add Skype4B User", ResponseCodes.SystemError, ex.Message, False)
            End Try

            ' Only catch-path responses reach this audit. It omits the user id because UserId is
            ' declared inside the Try and is out of scope here.
            If objResp.ResponseCode <> ResponseCodes.Success Or Not objResp.ResponseStatus Then
                Try
                    ' The Reason text joins the mapped code and the exception message, for example
                    ' InvalidData followed by the ArgumentNullException message.
                    SystemSettings.InsertAuditLog(DateTime.Now, Utility.Constants.EventGroup.User, Utility.Constants.EventItem.Create, _
                                            "AddLyncUser: Error while adding Skype4B user in current subscription. Parameters: Reason=" & objResp.ResponseCode.ToString & _
                                            " " & objResp.ResponseMessage, _
                                            "AddLyncUser: Error while adding Skype4B user in current subscription. Parameters: " & _
                                            "HostingId=" & HostingId & ", " & _
                                            "Reason=" & objResp.ResponseCode.ToString & " " & objResp.ResponseMessage & ", " & _
                                            "CompanyId=" & MPHeader.CompanyId & ", " & _
                                            "EmployeeId=" & MPHeader.EmployeeId & ", " & _
                                            "APIUserName=" & MPHeader.UserName, _
                                            Utility.Constants.ResponseType.Failure, AuditAccount)
                Catch
                End Try
            End If

            ' The caller receives the same object whose code and status decided whether the
            ' failure audit above was written.
            Return objResp

        End Function

#End Region

#End Region

    End Class

