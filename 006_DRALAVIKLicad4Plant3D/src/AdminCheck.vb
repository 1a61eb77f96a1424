' Reports whether the current process runs with administrator rights or could gain them through
' UAC, and enables or disables a named privilege on the process token. IsRunningAsAdmin uses the
' Windows role check. When that check fails, CanElevateToAdmin reads the token's elevation type
' through advapi32. RunningStandardButCanElevate combines the two answers. SetPrivilege looks up
' the privilege's LUID, opens the token with adjust and query rights, and applies a one-entry
' TOKEN_PRIVILEGES, turning each Win32 failure into a Win32Exception. All members are Shared and
' keep no state between calls.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.Security.Principal

Friend Class AdminCheck

    ' P/Invoke
    <DllImport("kernel32.dll")> _
    Private Shared Function GetCurrentProcess() As IntPtr

    End Function

    ''' <summary>
    ''' There are two OpenProcessToken overloads. The call in CanElevateToAdmin binds to this
    ''' UInteger one because TOKEN_QUERY is a UInteger, while the Integer literal in SetPrivilege
    ''' binds to the Integer overload below.
    ''' </summary>
    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr, _
            ByVal DesiredAccess As UInteger, _
            ByRef TokenHandle As IntPtr) As Boolean

    End Function


    ''' <summary>
    ''' TOKEN_QUERY (&amp;H8) allows reading token information but not changing it, so SetPrivilege
    ''' opens the token with its own wider mask instead.
    ''' </summary>
    Private Const TOKEN_QUERY As UInteger = &H8
    ' member of System.Security.Principal.TokenAccessLevels
    Private Enum TOKEN_INFO_CLASS
        ' member of System.Security.Principal.TokenInformationClass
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
        ''' <summary>
        ''' Of these values, only TokenElevationType (18) is passed anywhere in this class. The
        ''' numbering must match the Win32 TOKEN_INFORMATION_CLASS, because the enum is marshalled
        ''' as its integer value.
        ''' </summary>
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
        MaxTokenInfoClass = 29 ' MaxTokenInfoClass should always be the last enum
    End Enum

    ''' <summary>
    ''' Default (1) means no split token, Full (2) an elevated token and Limited (3) a filtered UAC
    ''' token. CanElevateToAdmin counts 2 and 3 as able to elevate.
    ''' </summary>
    Private Enum TOKEN_ELEVATION_TYPE
        ' member of System.Security.Principal.TokenElevationType
        TokenElevationTypeDefault = 1
        TokenElevationTypeFull = 2
        TokenElevationTypeLimited = 3
    End Enum

    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function GetTokenInformation(ByVal TokenHandle As IntPtr, _
        ByVal TokenInformationClass As TOKEN_INFO_CLASS, _
        ByVal TokenInformation As IntPtr, _
        ByVal TokenInformationLength As Integer, _
        ByRef ReturnLength As UInteger) As Boolean
    End Function


    ''' <summary>
    ''' Size in bytes of the 32-bit elevation type that GetTokenInformation writes into the
    ''' unmanaged buffer.
    ''' </summary>
    Private Const INT_SIZE As Integer = 4


    Public Shared Function IsRunningAsAdmin() As Boolean
        ' Under UAC, a filtered token usually reports False here even for an administrator
        ' account, which is why CanElevateToAdmin goes on to read the token itself.
        Return My.User.IsInRole(ApplicationServices.BuiltInRole.Administrator)
    End Function

    Public Shared Function CanElevateToAdmin() As Boolean

        Dim RunningAsAdmin As Boolean = IsRunningAsAdmin()

        ' If the app is running as admin - no need to look for UAC elevation.

        If RunningAsAdmin Then
            Return True
        End If

        ' It's possible that we haven't elevated to admin, but have

        ' elevation capability, so we check the current user's token.

        ' If we're not on Vista, then we can't elevate, so LUA = admin.

        If Environment.OSVersion.Version.Major <= 5 Then
            ' RunningAsAdmin is known to be False at this point, so systems with major version 5
            ' or lower, which have no UAC, always yield False.
            Return RunningAsAdmin
        End If

        Try
            ' A 4-byte unmanaged buffer receives the elevation type. Any exception on the way ends
            ' in the Catch below, which returns False.
            Dim handle As IntPtr = System.Runtime.InteropServices.Marshal.AllocHGlobal(INT_SIZE)

            ' Open the current process token.

            Dim tokenHandle As IntPtr = IntPtr.Zero

            OpenProcessToken(GetCurrentProcess(), TOKEN_QUERY, tokenHandle)


            ' Get the token elevation type.

            Dim dummy As UInteger = 0UI

            GetTokenInformation(tokenHandle, TOKEN_INFO_CLASS.TokenElevationType, handle,
                INT_SIZE, dummy)

            ' Only the buffer is needed after this point, so the token handle is closed before the
            ' value is read.
            CloseHandle(tokenHandle)


            ' Marshall the result and free unmanaged memory

            Dim elevationResult As TOKEN_ELEVATION_TYPE = CType(Marshal.ReadInt32(handle), TOKEN_ELEVATION_TYPE)

            Marshal.FreeHGlobal(handle)


            ' For example, an administrator account running filtered gets Limited (3) and True,
            ' while a plain standard account gets Default (1) and False.
            Return (elevationResult = TOKEN_ELEVATION_TYPE.TokenElevationTypeLimited OrElse
                elevationResult = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull)


        Catch ex As Exception

            Return False

        End Try

    End Function

    Public Shared Function RunningStandardButCanElevate() As Boolean

        ' And evaluates both sides. The result is True only when the token type is Full or Limited
        ' while the role check fails; if the role check succeeds the result is False.
        Return CanElevateToAdmin() And Not IsRunningAsAdmin()

    End Function


    ' P/Invoke - must use StructLayout, not class, for unmanaged memory.

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure LUID
        Public LowPart As UInteger
        Public HighPart As UInteger
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure LUID_AND_ATTRIBUTES
        Public Luid As LUID
        Public Attributes As UInteger
    End Structure


    <StructLayout(LayoutKind.Sequential)> _
    Private Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As UInteger

        ''' <summary>
        ''' SizeConst 1 fixes the inline array at exactly one entry, so each call can describe only
        ''' a single privilege.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Public Privileges As LUID_AND_ATTRIBUTES()
    End Structure


    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function LookupPrivilegeValue(ByVal lpSystemName As String,
        ByVal lpName As String, ByRef lpLuid As LUID) As Boolean

    End Function


    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function OpenProcessToken(ByVal ProcessHandle As IntPtr,
            ByVal DesiredAccess As Integer,
            ByRef TokenHandle As IntPtr) As Boolean

    End Function

    <DllImport("kernel32.dll", SetLastError:=True)> _
    Private Shared Function CloseHandle(ByVal hHandle As IntPtr) As Boolean

    End Function


    <DllImport("advapi32.dll", SetLastError:=True)> _
    Private Shared Function AdjustTokenPrivileges(ByVal TokenHandle As IntPtr,
        ByVal DisableAllPrivileges As Boolean,
        ByRef NewState As TOKEN_PRIVILEGES,
        ByVal BufferLength As Integer,
        ByRef PreviousState As TOKEN_PRIVILEGES,
        ByRef ReturnLength As IntPtr) As Boolean

    End Function

    ''' <summary>
    ''' PrivilegeName is a Win32 privilege name such as SeShutdownPrivilege. If the lookup or the
    ''' token open fails, the method throws before changing anything.
    ''' </summary>
    Public Shared Sub SetPrivilege(ByVal PrivilegeName As String,
        ByVal EnablePrivilege As Boolean)

        Dim win32ErrorCode As Integer = 0
        Dim privilegeLuid As LUID


        ' Get the local unique ID for the privilege.

        If Not LookupPrivilegeValue(Nothing, PrivilegeName, privilegeLuid) Then

            win32ErrorCode = Marshal.GetLastWin32Error()

            Throw New Win32Exception(win32ErrorCode, "LookupPrivilegeValue failed with error " & win32ErrorCode.ToString() & ".")

        End If


        ' Get current process token

        Dim tokenHandle As IntPtr

        ' &H28 combines TOKEN_ADJUST_PRIVILEGES (&H20) and TOKEN_QUERY (&H8). The handle is opened
        ' outside the Try, so the Finally closes only a handle that was actually obtained.
        If Not OpenProcessToken(Process.GetCurrentProcess().Handle, &H28, tokenHandle) Then

            win32ErrorCode = Marshal.GetLastWin32Error()

            Throw New Win32Exception(win32ErrorCode, "OpenProcessToken failed with error " & win32ErrorCode.ToString() & ".")

        End If


        Try

            ' Enable or disable the privilege

            Dim laa As LUID_AND_ATTRIBUTES = New LUID_AND_ATTRIBUTES()

            laa.Luid = privilegeLuid
            ' 2 is SE_PRIVILEGE_ENABLED; 0 leaves the privilege disabled.
            laa.Attributes = If(EnablePrivilege, 2UI, 0UI)

            Dim tp As TOKEN_PRIVILEGES = New TOKEN_PRIVILEGES()
            tp.PrivilegeCount = 1
            tp.Privileges = New LUID_AND_ATTRIBUTES() {laa}

            ' Update the privileges for this process

            Dim tpPrevious As TOKEN_PRIVILEGES = New TOKEN_PRIVILEGES()
            ' One element matches SizeConst 1. Marshal.SizeOf therefore gives 4 bytes for the
            ' count plus 12 for one LUID_AND_ATTRIBUTES (two 4-byte LUID parts and 4-byte
            ' attributes), 16 bytes in total.
            tpPrevious.Privileges = New LUID_AND_ATTRIBUTES(CInt(tp.PrivilegeCount)) {}

            Dim retSize As IntPtr

            If Not AdjustTokenPrivileges(tokenHandle, False, tp, Marshal.SizeOf(tpPrevious), tpPrevious, retSize) Then

                ' AdjustTokenPrivileges returns True even when the token lacks the privilege, so
                ' the ElseIf checks success again through the last error.
                win32ErrorCode = Marshal.GetLastWin32Error()

                Throw New Win32Exception(win32ErrorCode, "AdjustTokenPrivileges failed with error " & win32ErrorCode.ToString() & ".")

            ElseIf Marshal.GetLastWin32Error() = 1300 Then
                ' 1300 is ERROR_NOT_ALL_ASSIGNED: the token does not hold the privilege.
                win32ErrorCode = 1300

                Throw New Win32Exception(win32ErrorCode, "AdjustTokenPrivileges failed with error " & win32ErrorCode.ToString() & ".")

            End If


        Finally
            ' Runs on success and on exception alike, so the token handle opened above is always
            ' closed.
            CloseHandle(tokenHandle)
        End Try

    End Sub


End Class
