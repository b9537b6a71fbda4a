Imports System.Runtime.InteropServices

Namespace Org.Mentalis.Utilities

#Region "Internal structs and consts"    
    ''' <summary>
    ''' A LUID is a 64-bit identifier split into two 32-bit halves, low part first.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
    Friend Structure LUID
        Dim LowPart As Integer
        Dim HighPart As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Ansi, Pack:=1)> _
    Friend Structure LUID_AND_ATTRIBUTES
        Dim pLuid As LUID
        Dim Attributes As Integer
    End Structure

    ''' <summary>
    ''' Has room for exactly one entry, so only a PrivilegeCount of 1 matches this layout.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential, Pack:=1)> _
    Friend Structure TOKEN_PRIVILEGES
        Public PrivilegeCount As Integer
        Public Privileges As LUID_AND_ATTRIBUTES
    End Structure

#End Region

    ''' <summary>
    ''' LogOff, ShutDown, Reboot and PowerOff use the Win32 ExitWindowsEx flag values. Suspend and
    ''' Hibernate are negative, so they never collide with those flags.
    ''' </summary>
    Public Enum RestartOptions
        'shuts down the system and then restarts the system.
        Reboot = &H2
        'shuts down the system and logs off the user.
        LogOff = &H0
        'shuts down the system.
        ShutDown = &H1
        'shuts down the system and turns off the power.
        PowerOff = &H8
        'suspends the system by shutting power down into a suspended state.
        Suspend = -1
        'suspends the system by shutting power down into
        'hibernation mode (S4 state).
        Hibernate = -2
    End Enum

End Namespace
