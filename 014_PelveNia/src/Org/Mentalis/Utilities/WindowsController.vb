' Ends the Windows session through ExitWindowsEx, or suspends or hibernates the machine, through
' Win32 calls. The public ExitWindows sends suspend and hibernate to SuspendSystem and passes
' every other option to the protected ExitWindows. That overload first enables the shutdown
' privilege on the process token through EnableToken. CheckEntryPoint probes whether a DLL exposes
' an export before it is relied on. Native failures are raised as PrivilegeException carrying
' system message text from FormatError.
Option Strict On
Option Explicit On

Imports System
Imports System.Text
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports Microsoft.Win32

Namespace Org.Mentalis.Utilities

#Region " WindowsController class "
    Public Class WindowsController

#Region " Declarations "
        ''' <summary>
        ''' VB Declare statements set SetLastError, so Marshal.GetLastWin32Error right after a
        ''' failed call below returns that call's own error code.
        ''' </summary>
        Private Declare Function LoadLibrary Lib "kernel32" Alias "LoadLibraryA" (ByVal lpLibFileName As String) As IntPtr
        Private Declare Function FreeLibrary Lib "kernel32" (ByVal hLibModule As IntPtr) As Integer

        Private Declare Function GetProcAddress Lib "kernel32" (ByVal hModule As IntPtr, ByVal lpProcName As String) As IntPtr

        Private Declare Function SetSuspendState Lib "powrprof" (ByVal Hibernate As Integer, ByVal ForceCritical As Integer, ByVal DisableWakeEvent As Integer) As Integer

        Private Declare Function OpenProcessToken Lib "advapi32" (ByVal ProcessHandle As IntPtr, ByVal DesiredAccess As Integer, ByRef TokenHandle As IntPtr) As Integer
        Private Declare Function LookupPrivilegeValue Lib "advapi32" Alias "LookupPrivilegeValueA" (ByVal lpSystemName As String, ByVal lpName As String, ByRef lpLuid As LUID) As Integer
        Private Declare Function AdjustTokenPrivileges Lib "advapi32" (ByVal TokenHandle As IntPtr, ByVal DisableAllPrivileges As Integer, ByRef NewState As TOKEN_PRIVILEGES, ByVal BufferLength As Integer, ByRef PreviousState As TOKEN_PRIVILEGES, ByRef ReturnLength As Integer) As Integer

        Private Declare Function ExitWindowsEx Lib "user32" (ByVal uFlags As Integer, ByVal dwReserved As Integer) As Integer

        Private Declare Function FormatMessage Lib "kernel32" Alias "FormatMessageA" (ByVal dwFlags As Integer, ByVal lpSource As IntPtr, ByVal dwMessageId As Integer, ByVal dwLanguageId As Integer, ByVal lpBuffer As StringBuilder, ByVal nSize As Integer, ByVal Arguments As Integer) As Integer

        Private Const TOKEN_ADJUST_PRIVILEGES As Integer = 32
        Private Const TOKEN_QUERY As Integer = 8
        Private Const SE_PRIVILEGE_ENABLED As Integer = 2
        Private Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = &H1000
        Private Const EWX_FORCE As Integer = 4
#End Region

#Region " Constructor "
        Public Sub New()
        End Sub
#End Region

#Region " Public methods "
        Public Shared Sub ExitWindows(ByVal how As RestartOptions, ByVal force As Boolean)
            Select Case how
                Case RestartOptions.Suspend
                    WindowsController.SuspendSystem(False, force)
                Case RestartOptions.Hibernate
                    WindowsController.SuspendSystem(True, force)
                Case Else
                    ' Any option other than Suspend and Hibernate is passed on as its integer
                    ' value, which ExitWindowsEx takes as its flag word.
                    WindowsController.ExitWindows(CType(how, Integer), force)
            End Select
        End Sub
#End Region

#Region " Protected methods "
        Protected Shared Sub ExitWindows(ByVal how As Integer, ByVal force As Boolean)
            ' The privilege is enabled before the exit request, since ExitWindowsEx refuses
            ' shutdown and restart requests from a process whose token lacks it.
            WindowsController.EnableToken("SeShutdownPrivilege")
            ' Forcing ORs in the force bit: a value of 2 becomes 6, and a value that already has
            ' that bit keeps it whether force is set or not.
            If (force = True) Then how = how Or EWX_FORCE
            If WindowsController.ExitWindowsEx(how, 0) = 0 Then Throw New PrivilegeException(WindowsController.FormatError(Marshal.GetLastWin32Error()))
        End Sub

        Protected Shared Sub EnableToken(ByVal privilege As String)
            ' Non-NT platforms have no token privileges, so the method returns without doing
            ' anything; a missing AdjustTokenPrivileges export is likewise skipped without error.
            If (Environment.OSVersion.Platform <> PlatformID.Win32NT) Then
                Return
            End If
            If (WindowsController.CheckEntryPoint("advapi32.dll", "AdjustTokenPrivileges") = True) Then
                Dim hToken As IntPtr
                Dim privilegeLuid As LUID
                Dim tp As TOKEN_PRIVILEGES
                Dim tpPrevious As TOKEN_PRIVILEGES
                Dim cbPrevious As Integer

                ' The token is opened with adjust and query rights, which is the access
                ' AdjustTokenPrivileges needs on it.
                If (WindowsController.OpenProcessToken(Process.GetCurrentProcess().Handle, TOKEN_ADJUST_PRIVILEGES Or TOKEN_QUERY, hToken) = 0) Then Throw New PrivilegeException(WindowsController.FormatError(Marshal.GetLastWin32Error()))
                ' An empty system name makes the privilege lookup run against the local machine.
                If (WindowsController.LookupPrivilegeValue("", privilege, privilegeLuid) = 0) Then Throw New PrivilegeException(WindowsController.FormatError(Marshal.GetLastWin32Error()))

                tp.PrivilegeCount = 1
                tp.Privileges.Attributes = SE_PRIVILEGE_ENABLED
                tp.Privileges.pLuid = privilegeLuid

                ' Sizes are a 4-byte count plus 12 bytes per entry (8-byte LUID and 4-byte
                ' attributes); tpPrevious is still zeroed here, so cbPrevious is 4, while the new
                ' state with one entry measures 16.
                cbPrevious = 4 + 12 * tpPrevious.PrivilegeCount
                If WindowsController.AdjustTokenPrivileges(hToken, CType(0, Integer), tp, (4 + 12 * tp.PrivilegeCount), tpPrevious, cbPrevious) = 0 Then Throw New PrivilegeException(WindowsController.FormatError(Marshal.GetLastWin32Error()))
            End If
        End Sub

        Protected Shared Sub SuspendSystem(ByVal hibernate As Boolean, ByVal force As Boolean)
            ' Probing first turns a missing power export into PlatformNotSupportedException
            ' instead of an EntryPointNotFoundException thrown from the Declare call.
            If (WindowsController.CheckEntryPoint("powrprof.dll", "SetSuspendState") = False) Then Throw New PlatformNotSupportedException("The SetSuspendState method is not supported on this system!")
            ' The Booleans become 1 or 0, and the last argument is always 0, so wake events stay
            ' enabled.
            WindowsController.SetSuspendState(CType(IIf(hibernate = True, 1, 0), Integer), CType(IIf(force = True, 1, 0), Integer), CType(0, Integer))
        End Sub

        ''' <summary>
        ''' Loads the library only long enough to look up the export and frees it on both paths;
        ''' returns False when either the library or the export is absent.
        ''' </summary>
        Protected Shared Function CheckEntryPoint(ByVal library As String, ByVal method As String) As Boolean
            Dim ptr As IntPtr
            ptr = WindowsController.LoadLibrary(library)
            If (ptr.Equals(IntPtr.Zero) = False) Then
                If (WindowsController.GetProcAddress(ptr, method).Equals(IntPtr.Zero) = False) Then
                    WindowsController.FreeLibrary(ptr)
                    Return True
                End If
                WindowsController.FreeLibrary(ptr)
            End If
            Return False
        End Function

        Protected Shared Function FormatError(ByVal number As Integer) As String
            Try
                ' FormatMessage signals failure through its return value, which is not checked, so
                ' a failed lookup gives an empty string; only a thrown exception reaches the
                ' fallback text below.
                Dim message As New StringBuilder(255)
                WindowsController.FormatMessage(FORMAT_MESSAGE_FROM_SYSTEM, IntPtr.Zero, number, 0, message, message.Capacity, 0)
                Return message.ToString()
            Catch ex As Exception
                Return ("Unspecified error [" + number.ToString() + "]")
            End Try
        End Function
#End Region

    End Class
#End Region

#Region " PrivilegeException "
    Public Class PrivilegeException : Inherits Exception

#Region " Constructor "
        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
#End Region

    End Class
#End Region

End Namespace
