' Shared helpers that build payment-gateway checkout markup, strip HTML entities, and work out and
' enforce password rules. Every password member finds its rules in the same order. First comes an
' Active Directory policy looked up by AD user or hosted organisation; if there is none, the
' company's pipe-delimited PasswordPolicy setting is used. An AD user account type above 1 then
' overrides both. GetMinimumPasswordLength returns only the length, VerifyPasswordPolicy checks a
' password and throws the built message when it fails, and the two message methods turn the same
' rules into display text. The parameterless length lookup and the Razorpay builder read values
' from the ASP.NET session, so they need a live HttpContext.
Imports Microsoft.VisualBasic
Imports RendaVik.TalriRel.DBCore
Imports RendaVik.TalriRel.Utility
Imports RendaVik.TalriRel.Utility.Extensions
Imports RendaVik.TalriRel.BusinessObjects
Imports RendaVik.TalriRel.DataModels
Imports System.Web.UI.WebControls
Imports System.Web


Partial Public Class Helper


    ''' <summary>
    ''' Builds a button and an inline script that opens Razorpay checkout for the given order. Every
    ''' value placed inside a double-quoted JavaScript string passes through JavaScriptStringEncode
    ''' first, so a quote or backslash in a name or address cannot end the string early.
    ''' AmountInCents is written exactly as passed; no conversion happens here, unlike the Stripe
    ''' builder below.
    ''' </summary>
    Public Shared Function GetRazorPayCheckOutScript(APIKey As String, CurrencyISO As String, AmountInCents As String, CustomerName As String, CustomerEmail As String, Address As String, CustomerPhone As String, LiveMode As Boolean, Comments As String, GatewayOrderId As String, ReturnURL As String, HF_RazorPayPaymentId As String) As String
        Dim CheckOutScript As String = ""

        ' The button id rzp-button1 is fixed, and the click wiring at the end of the script looks
        ' up that same id.
        CheckOutScript &= "<button id=""rzp-button1"" class=""btn btn-primary waves-effect m-b-10"">" & Resources.Content.String301 & "</button><script src=""https://checkout.razorpay.com/v1/checkout.js""></script><script>" & vbNewLine
        ' Convert.ToString turns a missing CPCName or CLogo session value into an empty string, so
        ' the name and image fields come out empty rather than raising an error.
        CheckOutScript &= "var options = {""key"": """ & HttpUtility.JavaScriptStringEncode(APIKey) & """, ""amount"": """ & HttpUtility.JavaScriptStringEncode(AmountInCents) & """, ""currency"": """ & HttpUtility.JavaScriptStringEncode(CurrencyISO) & """, ""name"": """ & HttpUtility.JavaScriptStringEncode(Convert.ToString(HttpContext.Current.Session("CPCName"))) &
            """, ""description"": """ & HttpUtility.JavaScriptStringEncode(Comments) & """, ""image"": """ & HttpUtility.JavaScriptStringEncode(Convert.ToString(HttpContext.Current.Session("CLogo"))) & """, ""order_id"": """ & HttpUtility.JavaScriptStringEncode(GatewayOrderId) & """, " & vbNewLine
        ' remember_customer is always true, and callback_url carries the encoded ReturnURL.
        CheckOutScript &= """remember_customer"": true, ""callback_url"": """ & HttpUtility.JavaScriptStringEncode(ReturnURL) & """, " & vbNewLine
        CheckOutScript &= """prefill"": {""name"": """ & HttpUtility.JavaScriptStringEncode(CustomerName) & """, ""email"": """ & HttpUtility.JavaScriptStringEncode(CustomerEmail) & """, ""contact"": """ & HttpUtility.JavaScriptStringEncode(CustomerPhone) & """}, " & vbNewLine
        CheckOutScript &= """notes"": {""address"": """ & HttpUtility.JavaScriptStringEncode(Address) & """}, " & vbNewLine
        CheckOutScript &= """theme"": {""color"": ""#3399cc""} }; " & vbNewLine
        ' preventDefault stops the button's default action, which inside a form would be a submit,
        ' so the click only opens the checkout.
        CheckOutScript &= "var rzp1 = new Razorpay(options);document.getElementById(""rzp-button1"").onclick = function(e){ rzp1.open(); e.preventDefault();}"
        CheckOutScript &= "</script>"

        Return CheckOutScript
    End Function

    ''' <summary>
    ''' Returns a POST form to ActionURL that wraps Stripe's checkout.js button. The URL, key and
    ''' currency go through HtmlAttributeEncode because each sits inside a double-quoted attribute.
    ''' </summary>
    Public Shared Function GetStripeCheckoutScript(ActionURL As String, PrivateKey As String, DataAmount As Double, CurrencyCode As String) As String
        ' The amount is replaced by Utility.GetAmountInCents for the currency before use. Because
        ' it is a Double appended by string concatenation, its text follows the current culture's
        ' number format.
        DataAmount = Utility.GetAmountInCents(DataAmount, CurrencyCode)
        Dim CheckOutScript As String = ""

        CheckOutScript &= "<form action=""" & HttpUtility.HtmlAttributeEncode(ActionURL) & """ method=""POST"">" & System.Environment.NewLine
        CheckOutScript &= "<script src=""https://checkout.stripe.com/checkout.js"" class=""stripe-button"" data-key=""" & HttpUtility.HtmlAttributeEncode(PrivateKey) & """"
        CheckOutScript &= " data-amount=""" & DataAmount & """ data-currency=""" & HttpUtility.HtmlAttributeEncode(CurrencyCode) & """ data-name=""Stripe Payment Gateway"""
        ' The display name, image, locale and zip-code option are fixed and do not depend on any
        ' parameter.
        CheckOutScript &= " data-image=""https://www.rendavik.com/images/stripe-logo.png"" data-locale=""auto"" data-zip-code=""true"">" & System.Environment.NewLine
        CheckOutScript &= "</script>" & System.Environment.NewLine
        CheckOutScript &= "</form>" & System.Environment.NewLine

        Return CheckOutScript
    End Function

    ''' <summary>
    ''' Deletes a fixed set of named and decimal entities instead of decoding them, so the character
    ''' each one stands for is dropped: "A&amp;amp;B" becomes "AB". Entities not listed here, and
    ''' hex forms such as &amp;#x20AC;, pass through unchanged. A Nothing input throws on the first
    ''' Replace.
    ''' </summary>
    Public Shared Function RemoveHtmlEntities(input As String) As String
        input = input.Replace("&raquo;", String.Empty)

        ' Remove &nbsp;
        Input = Input.Replace("&nbsp;", String.Empty) _
            .Replace("&#160;", String.Empty)

        ' Remove <>
        Input = Input.Replace("&lt;", String.Empty) _
            .Replace("&#60;", String.Empty)
        ' &amp; is removed after &lt; and &gt;, so "&amp;lt;" ends up as "lt;".
        Input = Input.Replace("&gt;", String.Empty) _
            .Replace("&#62;", String.Empty)

        ' Remove &
        Input = Input.Replace("&amp;", String.Empty) _
            .Replace("&#38;", String.Empty)

        ' Remove "'
        Input = Input.Replace("&quot;", String.Empty) _
            .Replace("&#34;", String.Empty)

        ' Remove '
        Input = Input.Replace("&apos;", String.Empty) _
            .Replace("&#39;", String.Empty)

        ' Remove cent, pound, yen, euro, copyright, registered
        Input = Input.Replace("&cent;", String.Empty) _
            .Replace("&#162;", String.Empty)
        Input = Input.Replace("&pound;", String.Empty) _
            .Replace("&#163;", String.Empty)
        Input = Input.Replace("&yen;", String.Empty) _
            .Replace("&#165;", String.Empty)
        Input = Input.Replace("&euro;", String.Empty) _
            .Replace("&#8364;", String.Empty)

        ' Each pair covers both the named and the decimal form of one character, and the order
        ' among these symbol pairs does not affect the result.
        Input = Input.Replace("&copy;", String.Empty) _
            .Replace("&#169;", String.Empty)
        Input = Input.Replace("&reg;", String.Empty) _
            .Replace("&#174;", String.Empty)

        ' Input and input are the same identifier in VB, so this returns the fully stripped text.
        Return input
    End Function

    ''' <summary>
    ''' Returns the minimum password length from the session company's policy, and falls back to 12
    ''' whenever that policy cannot be read or parsed.
    ''' </summary>
    Public Shared Function GetMinimumPasswordLength() As Integer
        Dim Length As Integer = 12
        Dim Dr As SqlClient.SqlDataReader
        Dim Policy As String = String.Empty
        Try
            Try
                ' Any failure for the session company leads to a retry with company 1. Failures
                ' include a missing session value, no row (Item throws after a Read that found
                ' nothing) and a missing column.
                Dr = DBCore.SystemSettings.GetCompanySettings(CStr(HttpContext.Current.Session("CompanyId")))
                Using Dr
                    Dr.Read()
                    Policy = Dr.Item("PasswordPolicy").ToString
                    Dr.Close()
                End Using
            Catch ex As Exception
                ' This retry is outside the inner Try, so if it fails too, the outer Catch sets
                ' 12.
                Dr = DBCore.SystemSettings.GetCompanySettings(1)
                Using Dr
                    Dr.Read()
                    Policy = Dr.Item("PasswordPolicy").ToString
                    Dr.Close()
                End Using
            End Try
            If String.IsNullOrEmpty(Policy) Then Return 12
            ' The policy is pipe-delimited, with the length in the fifth field:
            ' "…|True|False|True|8" yields 8. If there are fewer than five fields, or that field
            ' is not numeric, the code throws and the outer Catch returns 12.
            Length = Convert.ToInt32(Policy.Split("|")(4))
        Catch ex As Exception
            Length = 12
        End Try
        Return Length
    End Function

    ''' <summary>
    ''' Works out the minimum length for an explicit company and AD context, following the same
    ''' AD-policy, account-type and company-policy order as VerifyPasswordPolicy, without touching
    ''' the session. Any exception that escapes the inner handlers, including a rethrown AD lookup
    ''' error, reaches the outer Catch and yields 12.
    ''' </summary>
    Public Shared Function GetMinimumPasswordLength(CompanyId As Integer, HostedOrgId As String, ADUserId As String) As Integer
        Dim Dr As SqlClient.SqlDataReader
        Dim Length As Integer = 10
        Dim isDefined As Boolean = False
        Try
            ' The AD policy lookup runs only when a hosted organisation id or AD user id is
            ' present and is not "0".
            If (Not String.IsNullOrEmpty(HostedOrgId) AndAlso HostedOrgId <> "0") OrElse (Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId <> "0") Then
                Dim ComplexityReq As Boolean
                Try
                    Dr = DBCore.ActiveDirectory.GetADPasswordPolicy(Nothing, ADUserId, HostedOrgId)
                    Dr.Read()
                    ComplexityReq = Dr.Item("PasswordMustMeetComplexityRequirements")
                    Length = Dr.Item("MinPasswordLength")
                    Dr.Close()
                    isDefined = True
                Catch ex As Exception
                    ' A message containing "no record" (in any case) means no AD policy exists, so
                    ' execution falls through with isDefined still False. Any other error is
                    ' rethrown to the outer Catch.
                    If ex.Message.ToLower.Contains("no record") Then
                        ''GOTO BELOW: No 0365 AD user type was found
                    Else
                        Throw ex
                    End If
                End Try

                ' The account-type override applies only when the AD user id parses as a positive
                ' number.
                If Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId.IsNumeric AndAlso CDbl(ADUserId) > 0 Then
                    Dim ADUserAccountTypeId As Integer = 1
                    ' Lookup failures are swallowed here and leave the type at 1, which means no
                    ' override.
                    Try
                        Using UserDR As SqlClient.SqlDataReader = ActiveDirectory.GetADUser(ADUserId)
                            UserDR.Read()
                            ADUserAccountTypeId = UserDR.Item("AccountTypeId")
                            UserDR.Close()
                        End Using
                    Catch ex As Exception
                    End Try

                    ' Any type above 1 returns from this block, and the type's PasswordLength wins
                    ' over the AD policy. If that lookup fails, type 2 gets 14 and type 3 gets 26.
                    ' Any other type keeps whatever Length already held: the AD length, or the
                    ' initial 10 when no AD policy was found.
                    If ADUserAccountTypeId > 1 Then
                        Try
                            Using DR_Type As SqlClient.SqlDataReader = DBCore.ActiveDirectory.GetUserAccountType(ADUserAccountTypeId)
                                DR_Type.Read()
                                Length = DR_Type.Item("PasswordLength")
                                ComplexityReq = DR_Type.Item("PasswordMustMeetComplexity")
                                DR_Type.Close()
                            End Using
                        Catch ex As Exception
                            If ADUserAccountTypeId = "2" Then
                                Length = 14
                            ElseIf ADUserAccountTypeId = "3" Then
                                Length = 26
                            End If
                        End Try
                        Return Length
                    ElseIf isDefined Then
                        Return Length
                    End If
                End If
            End If

            ' The company policy is used only when no AD policy was found. As in the session
            ' overload, it retries with company 1 on failure and reads the fifth pipe field.
            If Not isDefined Then
                Dim Policy As String = String.Empty
                Try
                    Dr = DBCore.SystemSettings.GetCompanySettings(CompanyId)
                    Using Dr
                        Dr.Read()
                        Policy = Dr.Item("PasswordPolicy").ToString
                        Dr.Close()
                    End Using
                Catch ex As Exception
                    Dr = DBCore.SystemSettings.GetCompanySettings(1)
                    Using Dr
                        Dr.Read()
                        Policy = Dr.Item("PasswordPolicy").ToString
                        Dr.Close()
                    End Using
                End Try
                If String.IsNullOrEmpty(Policy) Then Return 12
                Length = Convert.ToInt32(Policy.Split("|")(4))
            End If
        Catch ex As Exception
            Length = 12
        End Try
        Return Length
    End Function

    ''' <summary>
    ''' function added to verify password policy if it is 0365 or other AD then will be checked using ad otherwise default company policy
    ''' </summary>
    Public Shared Function VerifyPasswordPolicy(ByVal CompanyId As String, ByVal Password As String, ByVal ADUserId As String, ByVal HostedOrgId As String,
                                                ByVal ADUserAccountTypeId As Integer, Optional ByVal Cmd As SqlClient.SqlCommand = Nothing) As String
        ' Works out the rules, checks the password, and throws an Exception carrying the built
        ' message when the check fails. On success it returns the raw company PasswordPolicy
        ' string, which stays empty whenever an AD policy was used. Cmd is passed to the AD and
        ' company lookups but not to the user or account-type lookups.
        Dim isVerify As Boolean = False
        Dim UseUpperCase As Boolean = False
        Dim UseNumeric As Boolean = False
        Dim UseSpecial As Boolean = False
        Dim PswLength As Integer = 0
        Dim IsAD0365 As Boolean = False
        Dim NewPolicy As String = ""
        Dim Policy As String = ""
        ' Any %length% placeholder in FAM0045 is filled in below, and the text for each required
        ' character class is appended after it.
        Dim ErrorMsg As String = Resources.Content.FAM0045 + " " ' Specified password must have minimun of 
        Try
            Dim Dr As SqlClient.SqlDataReader
            If (Not String.IsNullOrEmpty(HostedOrgId) AndAlso HostedOrgId <> "0") OrElse (Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId <> "0") Then
                Try
                    Dr = DBCore.ActiveDirectory.GetADPasswordPolicy(Cmd, ADUserId, HostedOrgId)
                    Dr.Read()
                    Dim ComplexityReq As Boolean = Dr.Item("PasswordMustMeetComplexityRequirements")
                    Dim MinPasswordLength As Integer = Dr.Item("MinPasswordLength")
                    Dr.Close()
                    ' The AD policy's single complexity flag switches on all three character
                    ' classes together; there is no per-class setting from AD.
                    IsAD0365 = True

                    If ComplexityReq Then
                        UseUpperCase = True
                        UseNumeric = True
                        UseSpecial = True
                    End If
                    PswLength = MinPasswordLength
                Catch ex As Exception
                    ' "No record" falls through to the company policy. Other errors propagate to
                    ' the caller through the outer rethrow.
                    If ex.Message.ToLower.Contains("no record") Then
                        IsAD0365 = False
                        ''GOTO BELOW: No 0365 AD user type was found
                    Else
                        Throw ex
                    End If
                End Try
            End If

            If Not IsAD0365 Then
                ' In the company policy, fields 1 to 3 are Boolean flags for uppercase, numeric
                ' and special, and field 4 is the length. For example, "…|True|False|True|10"
                ' requires an uppercase letter, a special character and 10 characters.
                Dr = DBCore.SystemSettings.GetCompanySettings(Cmd, CompanyId)
                Using Dr
                    Dr.Read()
                    Policy = Dr.Item("PasswordPolicy").ToString
                    Dr.Close()
                End Using
                ' An empty company policy returns "" at once, so the password is accepted without
                ' any check.
                If String.IsNullOrEmpty(Policy) Then Return ""
                UseUpperCase = CBool(Policy.Split("|")(1))
                UseNumeric = CBool(Policy.Split("|")(2))
                UseSpecial = CBool(Policy.Split("|")(3))
                PswLength = CInt(Policy.Split("|")(4))
            End If


            ' A positive numeric AD user id replaces the passed ADUserAccountTypeId with the
            ' stored one. A failed lookup keeps the caller's value.
            If Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId.IsNumeric AndAlso CDbl(ADUserId) > 0 Then
                Try
                    Using UserDR As SqlClient.SqlDataReader = ActiveDirectory.GetADUser(ADUserId)
                        UserDR.Read()
                        ADUserAccountTypeId = UserDR.Item("AccountTypeId")
                        UserDR.Close()
                    End Using
                Catch ex As Exception
                End Try
            End If

            ' Account types above 1 override both AD and company rules. The flags are preset to
            ' True so that, if the type lookup fails, all three classes are required. The length
            ' is then 14 for type 2, 26 for type 3, and unchanged for other types.
            If ADUserAccountTypeId > 1 Then
                'check policy for type & make sure it matches with AD
                UseUpperCase = True
                UseNumeric = True
                UseSpecial = True
                Try
                    Using DR_Type As SqlClient.SqlDataReader = DBCore.ActiveDirectory.GetUserAccountType(ADUserAccountTypeId)
                        DR_Type.Read()
                        PswLength = DR_Type.Item("PasswordLength")
                        UseUpperCase = DR_Type.Item("PasswordMustMeetComplexity")
                        UseNumeric = DR_Type.Item("PasswordMustMeetComplexity")
                        UseSpecial = DR_Type.Item("PasswordMustMeetComplexity")
                        DR_Type.Close()
                    End Using
                Catch ex As Exception
                    If ADUserAccountTypeId = "2" Then
                        PswLength = 14
                    ElseIf ADUserAccountTypeId = "3" Then
                        PswLength = 26
                    End If
                End Try
            End If

            ' A length of 0 or below empties the message prefix, so the error lists only character
            ' classes.
            If PswLength <= 0 Then
                ErrorMsg = String.Empty
            Else
                ErrorMsg = ErrorMsg.Replace("%length%", PswLength)
            End If

            ' Each required class appends its resource text to the error message, in the order
            ' uppercase, numeric, special.
            If UseUpperCase Then
                NewPolicy &= "1" & "|"
                ErrorMsg &= Resources.Content.FAM0046 & " " ' uppercase
            Else
                NewPolicy &= "0" & "|"
            End If

            If UseNumeric Then
                NewPolicy &= "1" & "|"
                ErrorMsg &= Resources.Content.FAM0047 & " " ' numeric
            Else
                NewPolicy &= "0" & "|"
            End If

            If UseSpecial Then
                NewPolicy &= "1" & "|"
                ErrorMsg &= Resources.Content.FAM0048 & " "

            Else
                NewPolicy &= "0" & "|"
            End If
            NewPolicy &= PswLength

            ' Length is measured on the trimmed password, so leading and trailing spaces do not
            ' count. Under both AD and company rules, a length of 0 sets no minimum. A Nothing
            ' password throws here and reaches the caller.
            If (IsAD0365 AndAlso (PswLength <> 0) AndAlso (Password.Trim.Length < PswLength)) OrElse (Not IsAD0365 AndAlso Password.Trim.Length < PswLength) Then
                isVerify = False
            Else
                ' Each Has flag starts False. It is set when a matching character is seen or, for
                ' a class that is not required, on the first pass through the loop.
                Dim HasUpperCase As Boolean = False
                Dim HasSpecial As Boolean = False
                Dim HasLower As Boolean = False
                Dim HasNumeric As Boolean = False

                For Each chr As Char In Password.Trim
                    ' Requiring uppercase means the password needs one uppercase and one lowercase
                    ' letter; HasLower is tied to UseUpperCase.
                    If UseUpperCase And Not HasUpperCase Then
                        If Char.IsUpper(chr) Then HasUpperCase = True
                    End If
                    If UseUpperCase And Not HasLower Then
                        If Char.IsLower(chr) Then HasLower = True
                    End If

                    If Not UseUpperCase Then
                        HasLower = True
                        HasUpperCase = True
                    End If

                    If UseNumeric And Not HasNumeric Then
                        If Char.IsDigit(chr) Then
                            HasNumeric = True
                        End If
                    ElseIf Not UseNumeric Then
                        HasNumeric = True
                    End If

                    If UseSpecial And Not HasSpecial Then
                        ' A special character is a symbol, whitespace (possible only inside the
                        ' trimmed text), or any character that is neither a digit nor an upper- or
                        ' lowercase letter. Punctuation such as "!" or "#" therefore counts.
                        If Char.IsSymbol(chr) Or Char.IsWhiteSpace(chr) Or Not (Char.IsDigit(chr) Or Char.IsUpper(chr) Or Char.IsLower(chr)) Then HasSpecial = True
                    ElseIf Not UseSpecial Then
                        HasSpecial = True
                    End If

                    ' The loop stops at the first character by which all four flags hold. Example
                    ' with uppercase and numeric required and length 8: "Passw0rd" passes the
                    ' length test, P sets upper, a sets lower, special is set on the first pass,
                    ' and 0 completes the set. An empty trimmed password never enters the loop, so
                    ' it fails even when nothing is required.
                    If HasUpperCase And HasLower And HasNumeric And HasSpecial = True Then
                        isVerify = True
                        Exit For
                    End If
                Next

            End If

            ' A failed check surfaces only as this exception, and its Message holds the built
            ' requirement text.
            If Not isVerify Then Throw New Exception(ErrorMsg)

        Catch ex As Exception
            Throw ex
        End Try
        Return Policy
    End Function

    ''' <summary>
    ''' Builds a display sentence for the same rules VerifyPasswordPolicy applies, with two
    ''' differences. An empty company policy is not special-cased, so the Split indexing throws and
    ''' the exception reaches the caller. The account-type step also runs when only
    ''' ADUserAccountTypeId differs from 1.
    ''' </summary>
    Public Shared Function GetPasswordPolicyMessage(ByVal CompanyId As String, ByVal ADUserId As String, ByVal HostedOrgId As String, Optional ByVal ADUserAccountTypeId As Integer = 1) As String
        Dim ComplexityReq As Boolean = False
        Dim FinalMessage As String = ""
        Dim ResultMessage As String = "Specified password must have:"
        Dim UseUpperCase As Boolean = False
        Dim UseNumeric As Boolean = False
        Dim UseSpecial As Boolean = False
        Dim ErrorMsg As String = Resources.Content.FAM0045 & " " ' Specified password must have minimun of 
        Dim IsAD0365 As Boolean = False
        Dim MinPasswordLength As Integer = 0
        Try
            Dim Dr As SqlClient.SqlDataReader
            If (Not String.IsNullOrEmpty(HostedOrgId) AndAlso HostedOrgId <> "0") OrElse (Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId <> "0") Then
                Try
                    Dr = DBCore.ActiveDirectory.GetADPasswordPolicy(Nothing, ADUserId, HostedOrgId)
                    Dr.Read()
                    Dim PolicyComplexity As Boolean = Dr.Item("PasswordMustMeetComplexityRequirements")
                    Dim PolicyMinLength As Integer = Dr.Item("MinPasswordLength")
                    Dr.Close()
                    IsAD0365 = True

                    If PolicyComplexity Then
                        UseUpperCase = True
                        UseNumeric = True
                        UseSpecial = True
                    End If
                    MinPasswordLength = PolicyMinLength
                Catch ex As Exception
                    If ex.Message.ToLower.Contains("no record") Then
                        IsAD0365 = False
                        ''GOTO BELOW: No 0365 AD user type was found
                    Else
                        Throw ex
                    End If
                End Try
            End If

            If Not IsAD0365 Then
                Dr = DBCore.SystemSettings.GetCompanySettings(CompanyId)
                Using Dr
                    Dr.Read()
                    ' ResultMessage is reused to hold the raw policy string, whose fields are then
                    ' parsed exactly as in VerifyPasswordPolicy.
                    ResultMessage = Dr.Item("PasswordPolicy").ToString
                    Dr.Close()
                End Using
                UseUpperCase = CBool(ResultMessage.Split("|")(1))
                UseNumeric = CBool(ResultMessage.Split("|")(2))
                UseSpecial = CBool(ResultMessage.Split("|")(3))
                MinPasswordLength = CInt(ResultMessage.Split("|")(4))
            End If

            ' The override step runs for a positive numeric AD user id, or for a passed account
            ' type other than 1. When both exist, the stored type from GetADUser takes precedence
            ' over the parameter.
            If (Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId.IsNumeric AndAlso CDbl(ADUserId) > 0) OrElse (Not String.IsNullOrEmpty(ADUserAccountTypeId) AndAlso
                CStr(ADUserAccountTypeId).IsNumeric AndAlso ADUserAccountTypeId <> 1) Then
                Dim AdUserTypeId As Integer = ADUserAccountTypeId
                If Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId.IsNumeric AndAlso CDbl(ADUserId) > 0 Then
                    Try
                        Using UserDR As SqlClient.SqlDataReader = ActiveDirectory.GetADUser(ADUserId)
                            UserDR.Read()
                            AdUserTypeId = UserDR.Item("AccountTypeId")
                            UserDR.Close()
                        End Using
                    Catch ex As Exception
                    End Try
                End If

                ' Types above 1 preset all classes to True, then take length and complexity from
                ' the type. On failure they fall back to 14 for type 2 or 26 for type 3.
                If AdUserTypeId > 1 Then
                    'check policy for type & make sure it matches with AD
                    UseUpperCase = True
                    UseNumeric = True
                    UseSpecial = True
                    Try
                        Using DR_Type As SqlClient.SqlDataReader = DBCore.ActiveDirectory.GetUserAccountType(AdUserTypeId)
                            DR_Type.Read()
                            MinPasswordLength = DR_Type.Item("PasswordLength")
                            UseUpperCase = DR_Type.Item("PasswordMustMeetComplexity")
                            UseNumeric = DR_Type.Item("PasswordMustMeetComplexity")
                            UseSpecial = DR_Type.Item("PasswordMustMeetComplexity")
                            DR_Type.Close()
                        End Using
                    Catch ex As Exception
                        If AdUserTypeId = "2" Then
                            MinPasswordLength = 14
                        ElseIf AdUserTypeId = "3" Then
                            MinPasswordLength = 26
                        End If
                    End Try
                End If
            End If

            ' A length above 0 puts the filled FAM0045 text first; otherwise the message starts
            ' with the first class phrase.
            If MinPasswordLength > 0 Then
                ErrorMsg = ErrorMsg.Replace("%length%", MinPasswordLength)
                FinalMessage = ErrorMsg & " "
            End If
            If UseUpperCase Then
                FinalMessage &= Resources.Content.String626 & " " ' uppercase
            End If

            If UseNumeric Then
                FinalMessage &= Resources.Content.String624 & " " ' numeric
            End If

            If UseSpecial Then
                FinalMessage &= Resources.Content.String623 & " "
            End If

            ' Or-ing the Integer with the Booleans gives a non-zero value when any rule is set, so
            ' the trim and trailing-comma removal happen only when something was appended.
            If MinPasswordLength Or UseSpecial Or UseUpperCase Or UseNumeric Then
                FinalMessage = FinalMessage.Trim.TrimEnd(",")
            End If

            ' Commas are rewritten into prose. The first becomes a space plus AndMust, and the
            ' last remaining one becomes a space plus GN00008017. With the resource texts
            ' substituted, "A, B, C" becomes "A AndMust B, C" and then "A AndMust B GN00008017 C".
            ' A lone comma is handled by the first step only.
            Dim index As Integer = FinalMessage.IndexOf(",")
            If index > 0 Then
                FinalMessage = String.Format("{0} {1}{2}", FinalMessage.Substring(0, index), Resources.Content.AndMust, FinalMessage.Substring(index + 1))
            End If

            Dim LastIndex As Integer = FinalMessage.LastIndexOf(",")
            If LastIndex > 0 Then
                FinalMessage = String.Format("{0} {1}{2}", FinalMessage.Substring(0, LastIndex), Resources.Content.GN00008017, FinalMessage.Substring(LastIndex + 1))
            End If
            ' Exactly one full stop ends the message, whether or not the last phrase already had
            ' one.
            FinalMessage = FinalMessage.Trim.TrimEnd(".") & "."

        Catch ex As Exception
            Throw ex
        End Try
        Return FinalMessage
    End Function

    ''' <summary>
    ''' Uses the same rule order as GetPasswordPolicyMessage, minus the ADUserAccountTypeId
    ''' parameter. It joins the parts with "#" instead of spaces and uses String627 as the length
    ''' prefix. An empty company policy throws here as well.
    ''' </summary>
    Public Shared Function GetPasswordPolicyMessageForListDisplay(ByVal CompanyId As String, ByVal ADUserId As String, ByVal HostedOrgId As String) As String
        Dim ComplexityReq As Boolean = False
        Dim FinalMessage As String = ""
        Dim ResultMessage As String = "Specified password must have:"
        Dim UseUpperCase As Boolean = False
        Dim UseNumeric As Boolean = False
        Dim UseSpecial As Boolean = False
        Dim ErrorMsg As String = Resources.Content.String627 & " " ' Specified password must have minimun of 
        Dim IsAD0365 As Boolean = False
        Dim MinPasswordLength As Integer = 0

        Try
            Dim Dr As SqlClient.SqlDataReader
            If (Not String.IsNullOrEmpty(HostedOrgId) AndAlso HostedOrgId <> "0") OrElse (Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId <> "0") Then
                Try
                    Dr = DBCore.ActiveDirectory.GetADPasswordPolicy(Nothing, ADUserId, HostedOrgId)
                    Dr.Read()
                    Dim PolicyComplexity As Boolean = Dr.Item("PasswordMustMeetComplexityRequirements")
                    Dim PolicyMinLength As Integer = Dr.Item("MinPasswordLength")
                    Dr.Close()
                    IsAD0365 = True

                    If PolicyComplexity Then
                        UseUpperCase = True
                        UseNumeric = True
                        UseSpecial = True
                    End If
                    MinPasswordLength = PolicyMinLength
                Catch ex As Exception
                    If ex.Message.ToLower.Contains("no record") Then
                        IsAD0365 = False
                        ''GOTO BELOW: No 0365 AD user type was found
                    Else
                        Throw ex
                    End If
                End Try
            End If

            If Not IsAD0365 Then
                Dr = DBCore.SystemSettings.GetCompanySettings(CompanyId)
                Using Dr
                    Dr.Read()
                    ResultMessage = Dr.Item("PasswordPolicy").ToString
                    Dr.Close()
                End Using
                UseUpperCase = CBool(ResultMessage.Split("|")(1))
                UseNumeric = CBool(ResultMessage.Split("|")(2))
                UseSpecial = CBool(ResultMessage.Split("|")(3))
                MinPasswordLength = CInt(ResultMessage.Split("|")(4))
            End If

            If Not String.IsNullOrEmpty(ADUserId) AndAlso ADUserId.IsNumeric AndAlso CDbl(ADUserId) > 0 Then
                Dim ADUserAccountTypeId As Integer = 1
                Try
                    Using UserDR As SqlClient.SqlDataReader = ActiveDirectory.GetADUser(ADUserId)
                        UserDR.Read()
                        ADUserAccountTypeId = UserDR.Item("AccountTypeId")
                        UserDR.Close()
                    End Using
                Catch ex As Exception
                End Try

                If ADUserAccountTypeId > 1 Then
                    'check policy for type & make sure it matches with AD
                    UseUpperCase = True
                    UseNumeric = True
                    UseSpecial = True
                    Try
                        Using DR_Type As SqlClient.SqlDataReader = DBCore.ActiveDirectory.GetUserAccountType(ADUserAccountTypeId)
                            DR_Type.Read()
                            MinPasswordLength = DR_Type.Item("PasswordLength")
                            UseUpperCase = DR_Type.Item("PasswordMustMeetComplexity")
                            UseNumeric = DR_Type.Item("PasswordMustMeetComplexity")
                            UseSpecial = DR_Type.Item("PasswordMustMeetComplexity")
                            DR_Type.Close()
                        End Using
                    Catch ex As Exception
                        If ADUserAccountTypeId = "2" Then
                            MinPasswordLength = 14
                        ElseIf ADUserAccountTypeId = "3" Then
                            MinPasswordLength = 26
                        End If
                    End Try
                End If
            End If

            If MinPasswordLength > 0 Then
                ErrorMsg = ErrorMsg.Replace("%length%", MinPasswordLength)
                FinalMessage = ErrorMsg & "#"
            End If

            If UseUpperCase Then
                ' Commas inside String626 become "#" separators, and any leading or trailing "#"
                ' is trimmed before one is appended, so that text can yield several "#"-separated
                ' parts.
                FinalMessage &= Resources.Content.String626.Replace(",", "#").Trim("#") & "#" ' uppercase
            End If

            If UseNumeric Then
                FinalMessage &= Resources.Content.String624 & "#" ' numeric
            End If

            If UseSpecial Then
                FinalMessage &= Resources.Content.String623 & "#"
            End If

            If MinPasswordLength Or UseSpecial Or UseUpperCase Or UseNumeric Then
            End If

            ' Commas still present, which come from the other resource texts, get the same AndMust
            ' and GN00008017 rewrite as in GetPasswordPolicyMessage.
            Dim index As Integer = FinalMessage.IndexOf(",")
            If index > 0 Then
                FinalMessage = String.Format("{0} {1}{2}", FinalMessage.Substring(0, index), Resources.Content.AndMust, FinalMessage.Substring(index + 1))
            End If

            Dim LastIndex As Integer = FinalMessage.LastIndexOf(",")
            If LastIndex > 0 Then
                FinalMessage = String.Format("{0} {1}{2}", FinalMessage.Substring(0, LastIndex), Resources.Content.GN00008017, FinalMessage.Substring(LastIndex + 1))
            End If

            ' Only whitespace and periods are trimmed, so the "#" after the last part remains and
            ' no closing period is added.
            FinalMessage = FinalMessage.Trim.TrimEnd(".")

        Catch ex As Exception
            Throw ex
        End Try
        Return FinalMessage
    End Function

    ''' <summary>
    ''' Refills the list with one item per ServiceStatus member. Each item shows the member name
    ''' with underscores turned into spaces (a name like A_B shows as "A B") and uses the member's
    ''' integer value as its value.
    ''' </summary>
    Public Shared Sub FillStatus(DDL As DropDownList)
        DDL.Items.Clear()
        For Each ServiceStatus As Integer In [Enum].GetValues(GetType(BusinessObjects.Hosting.Constants.ServiceStatus))
            DDL.Items.Add(New ListItem([Enum].GetName(GetType(BusinessObjects.Hosting.Constants.ServiceStatus), ServiceStatus).Replace("_", " "), ServiceStatus))
        Next
        ' The SelectStatus prompt is inserted first with value "0", so an enum member whose value
        ' is 0 would share that value with it.
        DDL.Items.Insert(0, New ListItem(Resources.Content.SelectStatus, "0"))
    End Sub

End Class
