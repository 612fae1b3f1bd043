Option Strict Off
Option Explicit On

''' <summary>
''' Thin wrappers around Win32 calls in user32 used to show, restore and flash windows.
''' </summary>
Module API

    ' Constants for ShowWindow() Api
    Public Const SW_HIDE As Integer = 0
    Public Const SW_SHOWNORMAL As Integer = 1
    Public Const SW_SHOWMINIMIZED As Integer = 2
    Public Const SW_MAXIMIZE As Integer = 3
    ''' <summary>
    ''' SW_MAXIMIZE and SW_SHOWMAXIMIZED share the value 3, so either name has the same effect.
    ''' </summary>
    Public Const SW_SHOWMAXIMIZED As Integer = 3
    Public Const SW_SHOWNOACTIVATE As Integer = 4
    Public Const SW_SHOW As Integer = 5
    Public Const SW_MINIMIZE As Integer = 6
    Public Const SW_SHOWMINNOACTIVE As Integer = 7
    Public Const SW_SHOWNA As Integer = 8
    Public Const SW_RESTORE As Integer = 9
    Public Const SW_SHOWDEFAULT As Integer = 10
    ''' <summary>
    ''' SW_MAX equals SW_SHOWDEFAULT; it marks the highest command value, not a separate window
    ''' state.
    ''' </summary>
    Public Const SW_MAX As Integer = 10

    ' ShowWindow() Api lets you set the state of a window (Maximized, Minimized, Normal) 
    Public Declare Function ShowWindow Lib "User32" (ByVal hWnd As IntPtr, ByVal nCmdShow As Integer) As Boolean

    ' FlashWindow() Api will flash a non-active window to let the user know something has
    ' changed.
    Public Declare Function FlashWindow Lib "user32" (ByVal hwnd As Integer, ByVal bInvert As Integer) As Integer

End Module
