Imports System.Runtime.InteropServices

''' <summary>
''' The Win32 functions the picture editor (clipboard metafiles) and the print dialog (printer
''' properties) call. They live in Windows DLLs. Where a DLL or entry point is missing, as under
''' Mono, each function returns its failure value instead of throwing.
''' </summary>
Friend Module NativeMethods

    Private Declare Auto Function NativeOpenClipboard Lib "user32.dll" Alias "OpenClipboard" (ByVal hWndNewOwner As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    Private Declare Auto Function NativeIsClipboardFormatAvailable Lib "user32.dll" Alias "IsClipboardFormatAvailable" (ByVal format As Integer) As <MarshalAs(UnmanagedType.Bool)> Boolean
    Private Declare Auto Function NativeGetClipboardData Lib "user32.dll" Alias "GetClipboardData" (ByVal format As Integer) As IntPtr
    Private Declare Auto Function NativeCloseClipboard Lib "user32.dll" Alias "CloseClipboard" () As <MarshalAs(UnmanagedType.Bool)> Boolean
    Private Declare Auto Function NativeGlobalLock Lib "kernel32.dll" Alias "GlobalLock" (ByVal hMem As IntPtr) As IntPtr
    Private Declare Auto Function NativeGlobalUnlock Lib "kernel32.dll" Alias "GlobalUnlock" (ByVal hMem As IntPtr) As <MarshalAs(UnmanagedType.Bool)> Boolean
    Private Declare Auto Function NativeGlobalFree Lib "kernel32.dll" Alias "GlobalFree" (ByVal hMem As IntPtr) As IntPtr
    Private Declare Auto Function NativeDocumentProperties Lib "winspool.drv" Alias "DocumentProperties" (ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, ByVal deviceName As String, ByVal devModeOutput As IntPtr, ByVal devModeInput As IntPtr, ByVal mode As Integer) As Integer

    ''' <summary>False when the clipboard cannot be opened.</summary>
    Public Function OpenClipboard(ByVal hWndNewOwner As IntPtr) As Boolean
        Try
            Return NativeOpenClipboard(hWndNewOwner)
        Catch ex As DllNotFoundException
            Return False
        Catch ex As EntryPointNotFoundException
            Return False
        End Try
    End Function

    Public Function IsClipboardFormatAvailable(ByVal format As Integer) As Boolean
        Try
            Return NativeIsClipboardFormatAvailable(format)
        Catch ex As DllNotFoundException
            Return False
        Catch ex As EntryPointNotFoundException
            Return False
        End Try
    End Function

    ''' <summary>IntPtr.Zero when there is no data in the format.</summary>
    Public Function GetClipboardData(ByVal format As Integer) As IntPtr
        Try
            Return NativeGetClipboardData(format)
        Catch ex As DllNotFoundException
            Return IntPtr.Zero
        Catch ex As EntryPointNotFoundException
            Return IntPtr.Zero
        End Try
    End Function

    Public Function CloseClipboard() As Boolean
        Try
            Return NativeCloseClipboard()
        Catch ex As DllNotFoundException
            Return False
        Catch ex As EntryPointNotFoundException
            Return False
        End Try
    End Function

    ''' <summary>IntPtr.Zero when the memory cannot be locked.</summary>
    Public Function GlobalLock(ByVal hMem As IntPtr) As IntPtr
        Try
            Return NativeGlobalLock(hMem)
        Catch ex As DllNotFoundException
            Return IntPtr.Zero
        Catch ex As EntryPointNotFoundException
            Return IntPtr.Zero
        End Try
    End Function

    ''' <summary>1 while the memory is still locked, else 0.</summary>
    Public Function GlobalUnlock(ByVal hMem As IntPtr) As Integer
        Try
            Return If(NativeGlobalUnlock(hMem), 1, 0)
        Catch ex As DllNotFoundException
            Return 0
        Catch ex As EntryPointNotFoundException
            Return 0
        End Try
    End Function

    ''' <summary>IntPtr.Zero when the memory was freed, else the handle.</summary>
    Public Function GlobalFree(ByVal hMem As IntPtr) As IntPtr
        Try
            Return NativeGlobalFree(hMem)
        Catch ex As DllNotFoundException
            Return hMem
        Catch ex As EntryPointNotFoundException
            Return hMem
        End Try
    End Function

    ''' <summary>
    ''' Mode 14 (DM_IN_BUFFER Or DM_IN_PROMPT Or DM_OUT_BUFFER) shows the printer's own
    ''' properties dialog and writes the result back. A negative result is a failure.
    ''' </summary>
    Public Function DocumentProperties(ByVal hWnd As IntPtr, ByVal hPrinter As IntPtr, ByVal deviceName As String, ByVal devModeOutput As IntPtr, ByVal devModeInput As IntPtr, ByVal mode As Integer) As Integer
        Try
            Return NativeDocumentProperties(hWnd, hPrinter, deviceName, devModeOutput, devModeInput, mode)
        Catch ex As DllNotFoundException
            Return -1
        Catch ex As EntryPointNotFoundException
            Return -1
        End Try
    End Function

End Module
