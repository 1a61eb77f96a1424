' Answers questions about the current Windows process's administrator status and changes one
' privilege on its token. IsRunningAsAdmin asks the .NET principal for the Administrators role,
' CanElevateToAdmin falls back to reading the UAC elevation type from the process token, and
' RunningStandardButCanElevate combines the two to detect an administrator working under a
' filtered token. SetPrivilege looks up a privilege by name, opens the process token with adjust
' and query rights, sets or clears that one privilege and closes the handle whether or not the
' change succeeded. All members are Shared, so nothing is kept between calls.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Friend Class AdminCheck
    ''' <summary>
    ''' VB Declare statements record the Win32 last error after each call, which is why the failure
    ''' paths in SetPrivilege can read it with Marshal.GetLastWin32Error.
    ''' </summary>
    Private Declare Function GetCurrentProcess Lib "kernel32.dll" () As IntPtr
    Private Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As UInt32, ByRef TokenHandle As IntPtr) As Boolean
    Private Declare Function GetTokenInformation Lib "advapi32.dll" (ByVal TokenHandle As IntPtr, ByVal TokenInformationClass As TOKEN_INFO_CLASS, ByVal TokenInformation As IntPtr, ByVal TokenInformationLength As Integer, ByRef ReturnLength As UInt32) As Boolean
    ' Token information class
    Private Enum TOKEN_INFO_CLASS
        ''' <summary>
        ''' Members auto-number from 1 in declaration order, so they match the Windows
        ''' TOKEN_INFORMATION_CLASS values only while this order is kept; TokenElevationType, the
        ''' one used below, comes out as 18.
        ''' </summary>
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

    ' Elevation Type
    Private Enum TOKEN_ELEVATION_TYPE
        ''' <summary>
        ''' Default (1) means the token is not split by UAC, Full (2) is an elevated token and
        ''' Limited (3) is the filtered token of an administrator who has not elevated.
        ''' </summary>
        TokenElevationTypeDefault = 1
        TokenElevationTypeFull
        TokenElevationTypeLimited
    End Enum

    ''' <summary>
    ''' Being UInt32, this constant makes CanElevateToAdmin bind to the UInt32 overload of
    ''' OpenProcessToken.
    ''' </summary>
    Private Const TOKEN_QUERY As UInt32 = &H8

    ' Required to make GetTokenInformation call easier.
    Private Const INT_SIZE As Integer = 4

    ' Following are required declarations for granting/configuring user rights/privileges
    'The following structures are used when granting the user a particular right or privilege
    <StructLayout(LayoutKind.Sequential)> _
    Private Structure LUID
        Dim LowPart As UInt32
        Dim HighPart As UInt32
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure LUID_AND_ATTRIBUTES
        Dim Luid As LUID
        Dim Attributes As UInt32
    End Structure

    <StructLayout(LayoutKind.Sequential)> _
    Private Structure TOKEN_PRIVILEGES
        Dim PrivilegeCount As UInt32
        ''' <summary>
        ''' The array is marshaled inline with exactly one element, so PrivilegeCount must stay 1;
        ''' the whole struct marshals to 16 bytes: a 4-byte count plus an 8-byte LUID and 4-byte
        ''' attributes.
        ''' </summary>
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=1)> _
        Dim Privileges As LUID_AND_ATTRIBUTES()
    End Structure

    'The following APIs are used to adjust the privileges of the current process
    Private Declare Function LookupPrivilegeValue Lib "advapi32.dll" Alias "LookupPrivilegeValue" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As LUID) As Boolean
    Private Declare Function OpenProcessToken Lib "advapi32.dll" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Int32, ByRef TokenHandle As IntPtr) As Boolean
    Private Declare Function CloseHandle Lib "kernel32.dll" (ByVal hHandle As IntPtr) As Boolean
    Private Declare Function AdjustTokenPrivileges Lib "advapi32.dll" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Boolean, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByRef PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As IntPtr) As Boolean

    Public Shared Function IsRunningAsAdmin() As Boolean
        Return My.User.IsInRole(Microsoft.VisualBasic.ApplicationServices.BuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Returns True when already an administrator; on Windows with major version 5 or lower, which
    ''' has no elevation types, it returns the already-False blnIsAdmin; otherwise True only for a
    ''' Full or Limited elevation type, with Default or any exception giving False.
    ''' </summary>
    Public Shared Function CanElevateToAdmin() As Boolean
        ' If running as admin already, no need to try elevation
        Dim blnIsAdmin As Boolean = IsRunningAsAdmin()
        If blnIsAdmin Then Return True

        ' Must be Vista or higher
        If (System.Environment.OSVersion.Version.Major <= 5) Then Return blnIsAdmin

        Dim hToken As IntPtr
        Dim ElevationType As UInt32

        Try
            Dim Size As Integer = INT_SIZE
            Dim pElevationType As IntPtr = Marshal.AllocHGlobal(Size)
            ' Get current process token
            OpenProcessToken(GetCurrentProcess(), TOKEN_QUERY, hToken)

            ' Check to see if user has admin privileges but is not running elevated
            GetTokenInformation(hToken, TOKEN_INFO_CLASS.TokenElevationType, pElevationType, Size, ElevationType)
            ' GetTokenInformation's last argument put the byte count into ElevationType, not the
            ' type itself; the elevation type is read from the 4-byte buffer here.
            Dim lTokenElevationType As TOKEN_ELEVATION_TYPE = CType(Marshal.ReadInt32(pElevationType), TOKEN_ELEVATION_TYPE)
            Marshal.FreeHGlobal(pElevationType)
            Return lTokenElevationType = TOKEN_ELEVATION_TYPE.TokenElevationTypeLimited OrElse lTokenElevationType = TOKEN_ELEVATION_TYPE.TokenElevationTypeFull
        Catch exc As Exception
            ' Something went wrong, so assume not
            Return False
        Finally
            If hToken <> IntPtr.Zero Then CloseHandle(hToken)
        End Try
    End Function

    ''' <summary>
    ''' CanElevateToAdmin also returns True for an existing administrator, so the Not term removes
    ''' that case: an elevated administrator gives True And False = False, a filtered one gives True
    ''' And True = True.
    ''' </summary>
    Public Shared Function RunningStandardButCanElevate() As Boolean
        Dim blnCanElevate As Boolean = CanElevateToAdmin()
        Dim blnIsAdmin As Boolean = IsRunningAsAdmin()
        Return blnCanElevate And Not blnIsAdmin
    End Function

    Public Shared Sub SetPrivilege(ByVal PrivilegeName As String, ByVal EnablePrivilege As Boolean)
        Dim LastError As Int32 = 0
        Dim CurrentLuid As LUID

        If LookupPrivilegeValue(Nothing, PrivilegeName, CurrentLuid) = False Then
            'set the last error
            LastError = Marshal.GetLastWin32Error()
            Throw New Win32Exception(LastError, "LookupPrivilegeValue failed with error " + LastError.ToString() + ".")
        End If

        Dim currentProcess As IntPtr

        ' &H20 is TOKEN_ADJUST_PRIVILEGES and &H8 is TOKEN_QUERY, together &H28; this Integer mask
        ' selects the Int32 overload, and the token is opened before the Try so a failure here
        ' leaves no handle to close.
        If OpenProcessToken(System.Diagnostics.Process.GetCurrentProcess().Handle, &H20 Or &H8, currentProcess) = False Then
            'set the last error
            LastError = Marshal.GetLastWin32Error()
            Throw New Win32Exception(LastError, "OpenProcessToken failed with error " + LastError.ToString() + ".")
        End If

        Try
            Dim laa As New LUID_AND_ATTRIBUTES()
            laa.Luid = CurrentLuid
            ' 2 is SE_PRIVILEGE_ENABLED; 0 keeps the privilege in the token but disabled.
            laa.Attributes = If(EnablePrivilege, 2UI, 0UI)
            Dim tp As New TOKEN_PRIVILEGES()
            tp.PrivilegeCount = 1
            tp.Privileges = New LUID_AND_ATTRIBUTES() {laa}
            Dim tpPrevious As New TOKEN_PRIVILEGES()
            tpPrevious.Privileges = New LUID_AND_ATTRIBUTES(CInt(tp.PrivilegeCount)) {}
            Dim returnd As IntPtr
            ' False for DisableAllPrivileges changes only the listed privilege; the length passed
            ' is the 16-byte marshaled size of tpPrevious, which receives the prior state.
            If AdjustTokenPrivileges(currentProcess, False, tp, Marshal.SizeOf(tpPrevious), tpPrevious, returnd) = False Then
                'set the last error
                LastError = Marshal.GetLastWin32Error()
                Throw New Win32Exception(LastError, "AdjustTokenPrivileges failed with error " + LastError.ToString() + ".")
            Else
                ' 1300 means the token does not hold the privilege, so it was not enabled.
                LastError = Marshal.GetLastWin32Error()
                ' The API reports success even when it could not assign the privilege, so the last
                ' error is checked after success too; disabling a privilege the token lacks is not
                ' treated as an error.
                If EnablePrivilege AndAlso LastError = 1300 Then
                    Throw New Win32Exception(LastError, "AdjustTokenPrivileges failed with error " + LastError.ToString() + ".")
                End If
            End If
        Finally
            CloseHandle(currentProcess)
        End Try
    End Sub
End Class
