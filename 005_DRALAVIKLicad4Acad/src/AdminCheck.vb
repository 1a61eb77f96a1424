' Answers two questions about the current Windows process, and changes one privilege on its token.
' The questions are whether it already runs in the Administrator role and whether its user could
' be elevated to it. IsRunningAsAdmin checks role membership. CanElevateToAdmin builds on it and,
' on newer systems, reads the token's elevation type through the native token APIs.
' RunningStandardButCanElevate combines the two. SetPrivilege separately enables or disables one
' named privilege on the process token and reports each native failure as a Win32Exception
' carrying the last Win32 error code.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Runtime.InteropServices
Imports System.Security.Principal


Friend Class AdminCheck

    ''' <summary>
    ''' Values follow the Windows numbering starting at 1. Default means the token is not split,
    ''' Full is the elevated token, and Limited is the filtered token of an administrator account.
    ''' </summary>
    Private Enum TOKEN_ELEVATION_TYPE
        TokenElevationTypeDefault = 1
        TokenElevationTypeFull
        TokenElevationTypeLimited
    End Enum

    ''' <summary>
    ''' Sequential layout keeps the two 32-bit halves in the order the native 64-bit identifier
    ''' expects.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure LUID
        Public LowPart As UInteger
        Public HighPart As UInteger
    End Structure

    ''' <summary>
    ''' Numbering mirrors the native token information classes, so each value can be passed to
    ''' GetTokenInformation unchanged; only TokenElevationType is requested here.
    ''' </summary>
    Private Enum TOKEN_INFO_CLASS
        TokenUser = 1
        TokenGroups = 2
        TokenPrivileges = 3
        TokenOwner = 4
        TokenPrimaryGroup = 5
        TokenDefaultDacl = 6
        TokenSource = 7
        TokenType = 8
        TokenImpersonationLevel = 9
        TokenStatistics = 10
        TokenRestrictedSids = 11
        TokenSessionId = 12
        TokenGroupsAndPrivileges = 13
        TokenSessionReference = 14
        TokenSandBoxInert = 15
        TokenAuditPolicy = 16
        TokenOrigin = 17
        TokenElevationType = 18
        TokenLinkedToken = 19
        TokenElevation = 20
        TokenHasRestrictions = 21
        TokenAccessInformation = 22
        TokenVirtualizationAllowed = 23
        TokenVirtualizationEnabled = 24
        TokenIntegrityLevel = 25
        TokenUIAccess = 26
        TokenMandatoryPolicy = 27
        TokenLogonSid = 28
        MaxTokenInfoClass = 29
    End Enum

    Private Structure LUID_AND_ATTRIBUTES
        Public Luid As LUID
        Public Attributes As UInteger
    End Structure

    ''' <summary>
    ''' SizeConst 1 marshals a single inline privilege entry, matching the PrivilegeCount of 1 that
    ''' SetPrivilege sets.
    ''' </summary>
    Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As UInteger

        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)>
        Public Privileges As LUID_AND_ATTRIBUTES()
    End Structure


    <DllImport("kernel32.dll")>
    Private Shared Function GetCurrentProcess() As IntPtr
    End Function

    ''' <summary>
    ''' This overload takes the access mask as UInt32 and is picked by CanElevateToAdmin, which
    ''' passes the UInt32 TOKEN_QUERY constant.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As UInt32, ByRef TokenHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function GetTokenInformation(ByVal TokenHandle As IntPtr,
                                                ByVal TokenInformationClass As TOKEN_INFO_CLASS,
                                                ByVal TokenInformation As IntPtr,
                                                ByVal TokenInformationLength As Integer,
                                                ByRef ReturnLength As UInteger) As Boolean
    End Function


    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function LookupPrivilegeValue(ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As LUID) As Boolean
    End Function

    ''' <summary>
    ''' This Int32 overload is picked by SetPrivilege, whose literal access mask is an Integer.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Int32, ByRef TokenHandle As IntPtr) As Boolean
    End Function

    <DllImport("kernel32.dll", SetLastError:=True)>
    Private Shared Function CloseHandle(ByVal hHandle As IntPtr) As Boolean
    End Function

    <DllImport("advapi32.dll", SetLastError:=True)>
    Private Shared Function AdjustTokenPrivileges(ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean,
    ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Int32, ByRef PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As IntPtr) As Boolean
    End Function


    Private Const TOKEN_QUERY As UInt32 = &H8UI

    ''' <summary>
    ''' Byte size of the unmanaged buffer that receives the elevation type, which the native call
    ''' writes as a 32-bit value.
    ''' </summary>
    Private Const INT_SIZE As Integer = 4


    ''' <summary>
    ''' Role membership reflects the token the process actually runs with, so an administrator
    ''' account running under a filtered token reports False.
    ''' </summary>
    Public Shared Function IsRunningAsAdmin() As Boolean
        Return My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Returns True at once when already in the Administrator role. On systems whose major version
    ''' is above 5 it returns True for a Full or Limited elevation type and False for Default. It
    ''' also returns False if any step throws.
    ''' </summary>
    Public Shared Function CanElevateToAdmin() As Boolean

        Dim isAdmin As Boolean = IsRunningAsAdmin()

        If isAdmin Then Return True

        'Are we using Vista or later?
        If Environment.OSVersion.Version.Major > 5 Then

            Try
                Dim hToken As IntPtr
                ' Unmanaged buffer owned by this method; it is released after the value is read
                ' back.
                Dim hTokenInfo As IntPtr = Marshal.AllocHGlobal(INT_SIZE)
                Dim tokenInfoMaxSize As UInt32

                OpenProcessToken(GetCurrentProcess(), TOKEN_QUERY, hToken)

                GetTokenInformation(hToken, TOKEN_INFO_CLASS.TokenElevationType, hTokenInfo, INT_SIZE, tokenInfoMaxSize)
                CloseHandle(hToken)

                ' For example, a read value of 3 maps to TokenElevationTypeLimited, so the user
                ' has an admin token available and the method returns True.
                Dim elevationType As TOKEN_ELEVATION_TYPE = CType(Marshal.ReadInt32(hTokenInfo), TOKEN_ELEVATION_TYPE)

                Marshal.FreeHGlobal(hTokenInfo)

                Return elevationType = TOKEN_ELEVATION_TYPE.TokenElevationTypeLimited OrElse elevationType = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull

            Catch e As Exception
                Return False
            End Try

        End If

        ' Reached only on older systems when the role check failed, so this returns False.
        Return isAdmin

    End Function

    ''' <summary>
    ''' Non-short-circuit And evaluates both sides. The result is True only when elevation is
    ''' possible but the role check is currently False.
    ''' </summary>
    Public Shared Function RunningStandardButCanElevate() As Boolean
        Return CanElevateToAdmin() And Not IsRunningAsAdmin()
    End Function

    ''' <summary>
    ''' Looks up the privilege's identifier, opens the process token, then applies a single-entry
    ''' privilege change. Each failing native step throws a Win32Exception with the last error.
    ''' </summary>
    Public Shared Sub SetPrivilege(ByVal PrivilegeName As String, ByVal EnablePrivilege As Boolean)
        ' see: https://msdn.microsoft.com/en-us/library/windows/desktop/aa379180(v=vs.85).aspx for more information
        Dim rc As Integer = 0
        Dim myLuid As LUID
        ' Passing Nothing as the system name looks the privilege up on the local machine.
        If Not LookupPrivilegeValue(Nothing, PrivilegeName, myLuid) Then
            rc = Marshal.GetLastWin32Error()
            Throw New Win32Exception(rc, "LookupPrivilegeValue failed with error " & rc.ToString & ".")
        End If

        Dim hToken As IntPtr
        ' The 8 in this mask equals TOKEN_QUERY above.
        If Not OpenProcessToken(Process.GetCurrentProcess.Handle, 32 Or 8, hToken) Then
            rc = Marshal.GetLastWin32Error()
            Throw New Win32Exception(rc, "OpenProcessToken failed with error " & rc.ToString & ".")
        End If

        Try
            Dim tokenPrivilege As New LUID_AND_ATTRIBUTES
            tokenPrivilege.Luid = myLuid
            tokenPrivilege.Attributes = If(EnablePrivilege, 2UI, 0UI) ' SE_PRIVILEGE_ENABLED or disabled
            Dim tokenPrivileges As New TOKEN_PRIVILEGES
            tokenPrivileges.PrivilegeCount = 1
            tokenPrivileges.Privileges = {tokenPrivilege}
            Dim prevPrivileges As New TOKEN_PRIVILEGES
            ' BufferLength below is Marshal.SizeOf of this structure, so the API can write the
            ' previous state of the one entry back into it.
            prevPrivileges.Privileges = New LUID_AND_ATTRIBUTES(CInt(tokenPrivileges.PrivilegeCount)) {}
            Dim rlenght As IntPtr
            ' The API can return True without assigning the privilege, so the last error is
            ' checked again after a successful call.
            If Not AdjustTokenPrivileges(hToken, False, tokenPrivileges, Marshal.SizeOf(prevPrivileges), prevPrivileges, rlenght) Then
                ' => see: https://support.microsoft.com/en-us/kb/304301
                rc = Marshal.GetLastWin32Error()
                Throw New Win32Exception(rc, "AdjustTokenPrivileges failed with error " & rc.ToString & ".")
            ElseIf Marshal.GetLastWin32Error() = 1300 Then
                ' 1300 is ERROR_NOT_ALL_ASSIGNED: the token does not hold the privilege.
                Throw New Win32Exception(1300, "AdjustTokenPrivileges failed with error 1300.")
            End If

        Finally
            ' Runs on both the normal and throwing paths. A failed lookup throws before the handle
            ' exists, so it never reaches here.
            CloseHandle(hToken)
        End Try
    End Sub

End Class
