Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.ApplicationServices

''' <summary>
''' Queries the process token to tell whether the process runs elevated as an administrator or could
''' be elevated under UAC, and switches a single privilege on the process token.
''' </summary>
Class AdminCheck

    Private Structure LUID
        Public LowPart As UInteger
        Public HighPart As UInteger
    End Structure
    Private Structure LUID_AND_ATTRIBUTES
        Public Luid As LUID
        Public Attributes As UInteger
    End Structure
    Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As UInteger
        ''' <summary>
        ''' SizeConst 1 marshals exactly one LUID_AND_ATTRIBUTES inline, so this structure carries
        ''' only one privilege and PrivilegeCount has to stay 1.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> Public Privileges As LUID_AND_ATTRIBUTES()
    End Structure

    ''' <summary>
    ''' Members count up from 1 to match the Win32 numbering, so TokenElevationType is 18; inserting
    ''' or reordering a member shifts every value after it.
    ''' </summary>
    Private Enum TOKEN_INFO_CLASS As Integer
        TokenUser = 1
        TokenGroups
        TokenPrivileges
        TokenOwner
        TokenPrimaryGroup
        TokenDefaultDacl
        TokenSource
        TokenType
        TokenImpersonationLevel
        TokenStatistics
        TokenRestrictedSids
        TokenSessionId
        TokenGroupsAndPrivileges
        TokenSessionReference
        TokenSandBoxInert
        TokenAuditPolicy
        TokenOrigin
        TokenElevationType
        TokenLinkedToken
        TokenElevation
        TokenHasRestrictions
        TokenAccessInformation
        TokenVirtualizationAllowed
        TokenVirtualizationEnabled
        TokenIntegrityLevel
        TokenUIAccess
        TokenMandatoryPolicy
        TokenLogonSid
        MaxTokenInfoClass
    End Enum

    ''' <summary>
    ''' Values as read from the token: 1 Default, 2 Full, 3 Limited.
    ''' </summary>
    Private Enum TOKEN_ELEVATION_TYPE As Integer
        ' NOTE: when run from a NON-Elevated process, this enum ALWAYS reads TokenElevationTypeDefault

        TokenElevationTypeDefault = 1
        TokenElevationTypeFull
        TokenElevationTypeLimited
    End Enum

    Private Const TOKEN_QUERY As UInteger = &H8
    Private Const ERROR_NOT_ALL_ASSIGNED As Integer = 1300
    ''' <summary>
    ''' The elevation type comes back as a 32-bit integer, so a 4-byte buffer holds it.
    ''' </summary>
    Private Const INT_SIZE As Integer = 4

    <DllImport("kernel32.dll")> _
    Private Shared Function GetCurrentProcess() As IntPtr
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function OpenProcessToken(ProcessHandle As IntPtr, _
                                             DesiredAccess As UInteger, _
                                             ByRef TokenHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function GetTokenInformation(TokenHandle As IntPtr, _
                                          ByVal TokenInformationClass As TOKEN_INFO_CLASS, _
                                          TokenInformation As IntPtr, _
                                          TokenInformationLength As Integer, _
                                          ByRef ReturnLength As UInteger) As Boolean
    End Function

    <DllImport("advapi32.dll", _
        SetLastError:=True)> _
    Private Shared Function LookupPrivilegeValue( _
        lpSystemName As String, _
        lpName As String, _
        ByRef lpLuid As LUID) _
        As Boolean
    End Function

    ''' <summary>
    ''' This overload takes the access mask as Integer; a call picks this one or the UInteger one by
    ''' the type of the mask argument.
    ''' </summary>
    <DllImport("advapi32.dll", _
        SetLastError:=True)> _
    Private Shared Function OpenProcessToken( _
        ProcessHandle As IntPtr, _
        DesiredAccess As Integer, _
        ByRef TokenHandle As IntPtr) _
        As Boolean
    End Function

    <DllImport("kernel32.dll", _
    SetLastError:=True)> _
    Private Shared Function CloseHandle(hHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", _
         SetLastError:=True)> _
    Private Shared Function AdjustTokenPrivileges( _
        ByVal TokenHandle As IntPtr, _
        ByVal DisableAllPrivileges As Boolean, _
        ByRef NewState As TOKEN_PRIVILEGES, _
        ByVal BufferLength As Integer, _
        ByRef PreviousState As TOKEN_PRIVILEGES, _
        ByRef ReturnLength As IntPtr) _
        As Boolean
    End Function

    ''' <summary>
    ''' Check if the current user is an Administrator with elevate rights, is running in that elevated process
    ''' (NOTE: If the user is an adim with elevate rights but current process is not elevated, then this function
    ''' returns FALSE)
    ''' NOTE: this function leverages a bug in VB.NET; February 12, 2013
    ''' </summary>
    Public Shared Function IsRunningAsAdmin() As Boolean

        '' This routine returns TRUE if user is an Administrator AND running in an elevated TRUST
        '' LEVEL. This is unique to the VB.NET language because the compiler leverages the fact
        '' that this routine lives in our MAIN module and thus the string parameter
        '' "BuiltInRole.Administrator" is enough to cause the Framework to resolve "ALL" user
        '' settings that MATTER. within the WINDOWS CONTEXT these include; User (Build-in Administrator),
        '' group (Members of the Administrators group) AND "Role" - whether the running account IS IN THAT
        '' GROUP and currently running as an ADMINISTRATOR.
        Return My.User.IsInRole(BuiltInRole.Administrator)

    End Function


    ''' <summary>
    ''' Check if the current user is an Administrator (in an elevated trust level) or if a STANDARD ADMIN user (yet running at STD-user TRUST LEVEL ....) 
    ''' that quacks like a duck through and through ... but isn't a duck - AU - for now.
    ''' </summary>
    Public Shared Function CanElevateToAdmin() As Boolean

        ' Only set on the administrator branch; the other branches return directly.
        Dim result As Boolean        ' intermediate result

        '' We test "CanElevate" state to determine whether a DUCK is running for being what it looks like
        '' or - FAIL for a duck that presents itself as a duck but is - no duck.
        Dim blIsAdmin As Boolean = IsRunningAsAdmin()

        ' Detect if Limited by UAC: This is done by detecting the presence of a token of type TokenElevationTypeLimited
        ' NOTE: 1.) If running ON ELEVATION PRIVILEGES, then the ELEVATION TOKEN is always present REGARDLESS OF THE SWITCH
        '          We thus need to test for that
        '       2.) If an application is NOT on Elevated privileges, running as an Admin, then the presense of that Limited token may
        '           BE THE ONLY WAY to detect that ..... because a suitably privileged caller MAY have ceded its privileges,
        '           thus preventing pur IsElevated test from resolving to TRUE
        ' If the user is administrator and on an elevated TRUST LEVEL process, indicate that with TRUE'

        Dim hTok As IntPtr = Nothing
        Dim dwSize As UInteger = Nothing
        Dim te As TOKEN_ELEVATION_TYPE = Nothing

        If blIsAdmin = True Then         ' can run, in fact, runs as an Admin already
            result = True                ' Have a go .....
        ElseIf (Environment.OSVersion.Version.Major > 5) Then
            ' We can run this on Win2008 or Win7 or so, only .....
            Try

                ' Unmanaged memory is not garbage collected and has to be released with
                ' FreeHGlobal once the value is read.
                Dim pTET As IntPtr = Marshal.AllocHGlobal(INT_SIZE)

                ' TOKEN_QUERY here is the UInteger class constant, so the UInteger overload of
                ' OpenProcessToken is used.
                OpenProcessToken(GetCurrentProcess(), TOKEN_QUERY, hTok)
                GetTokenInformation(hTok, TOKEN_INFO_CLASS.TokenElevationType, pTET, INT_SIZE, dwSize)
                CloseHandle(hTok)

                ' A value of 2 (Full) or 3 (Limited) means UAC split the token, so elevation is
                ' possible; 1 (Default) gives False.
                te = CType(Marshal.ReadInt32(pTET), TOKEN_ELEVATION_TYPE)
                Marshal.FreeHGlobal(pTET)

                ' if (te == TokenElevationTypeLimited): can run, is not an Admin and thus not RUNNING AS elevated
                '                                       can "be had" as a DUCK ... 
                ' else: we are quacking like a duck but in fact ..... have gone for an extended nap ...

                Return te = TOKEN_ELEVATION_TYPE.TokenElevationTypeLimited OrElse
                       te = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull

            Catch ex As Exception
                ' Any failure while querying the token counts as unable to elevate.
                Return False

            End Try
        Else   ' can't "get elevated" for systems that do not come with UAC, anyway, just return the "IsRunningAsAdmin() result - True for a PLAIN Windows XP demo system
            ' Major version 5 or lower has no UAC, so the administrator check alone decides.
            Return blIsAdmin
        End If

        ' used to intermediately store the function state
        Return result
    End Function

    ' returns TRUE if user can elevate AND is NOT running at Admin TRUST level
    Public Shared Function RunningStandardButCanElevate() As Boolean
        ' And evaluates both operands, so the administrator check runs twice; True only for an
        ' administrator whose process is not elevated.
        Return CanElevateToAdmin() And Not IsRunningAsAdmin()
    End Function

    Public Shared Sub SetPrivilege(ByVal PrivilegeName As String, ByVal EnablePrivilege As Boolean)
        ' Set the specified privilege value for the process token.

        Dim lastError As Integer = 0
        ' Nothing as system name looks the privilege up on the local machine.
        Dim tkp As New LUID()

        ' Get the local system ID for the specified privilege.

        If Not LookupPrivilegeValue(Nothing, PrivilegeName, tkp) Then
            ' Reading the Win32 error works only because the declaration sets SetLastError, and it
            ' must happen right after the failed call.
            lastError = Marshal.GetLastWin32Error()

            Throw New Win32Exception(lastError, "LookupPrivilegeValue failed with error " & lastError.ToString() & ".")
        End If

        ' Open the future process token.

        Dim TOKEN_ADJUST_PRIVILEGES As Integer = &H20
        ' These locals are Integer and shadow the class constant, so the Integer overload of
        ' OpenProcessToken is chosen below.
        Dim TOKEN_QUERY As Integer = &H8

        Dim myProc As System.Diagnostics.Process = System.Diagnostics.Process.GetCurrentProcess()
        Dim tokenHandle As IntPtr
        ' 0x20 or 0x8 gives the mask 0x28: adjusting needs TOKEN_ADJUST_PRIVILEGES, returning the
        ' previous state needs TOKEN_QUERY.
        If Not OpenProcessToken(myProc.Handle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, tokenHandle) Then
            lastError = Marshal.GetLastWin32Error()

            Throw New Win32Exception(lastError, "OpenProcessToken failed with error " & lastError.ToString() & ".")
        End If

        ' From here the token handle is open; Finally closes it on both the success and the
        ' throwing path.
        Try
            ' Set an LUID_AND_ATTRIBUTES structure with the specified LUID.

            Dim luidAndAttributes = New LUID_AND_ATTRIBUTES()
            luidAndAttributes.Luid = tkp
            ' 2 is SE_PRIVILEGE_ENABLED; 0 leaves the privilege disabled.
            luidAndAttributes.Attributes = If(EnablePrivilege, 2UI, 0UI)

            ' Construct a TOKEN_PRIVILEGES structure containing the LUID_AND_ATTRIBUTES structure from the previous step.

            Dim newState As New TOKEN_PRIVILEGES()
            newState.PrivilegeCount = 1
            newState.Privileges = {luidAndAttributes}

            ' Adjust the token privileges.

            Dim previousState As New TOKEN_PRIVILEGES()
            previousState.Privileges = New LUID_AND_ATTRIBUTES(newState.PrivilegeCount) {}

            Dim returnLength As IntPtr
            ' Marshal.SizeOf gives 16 bytes: 4 for the count plus 12 for the single inline
            ' LUID_AND_ATTRIBUTES (8 for the LUID, 4 for the attributes).
            If Not AdjustTokenPrivileges(tokenHandle, False, newState, Marshal.SizeOf(previousState), previousState, returnLength) Then
                lastError = Marshal.GetLastWin32Error()

                Throw New Win32Exception(lastError, "AdjustTokenPrivileges failed with error " & lastError.ToString() & ".")
            End If
            lastError = Marshal.GetLastWin32Error()
            If EnablePrivilege AndAlso lastError = ERROR_NOT_ALL_ASSIGNED Then
                Throw New Win32Exception(lastError, "AdjustTokenPrivileges did not assign the privilege, error " & lastError.ToString() & ".")
            End If
        Finally
            Call CloseHandle(tokenHandle)
        End Try
    End Sub

End Class
