' Declares the fields of a Windows Forms window that shows one label for each of a set of keyboard
' keys, plus labels for counts, mode and log actions and a list box for messages. The form also
' holds the state its logic works from: a Normal or Diagnostics mode flag, an on/off switch for
' key press counting, and counts kept at three levels, each with a timestamp and a string. The
' constructor builds the controls through InitializeComponent. Dispose releases the component
' container before the base form disposes.
Imports System.Runtime.InteropServices
Imports vb = Microsoft.VisualBasic
Imports IL.Library


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class hKBTest
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each of these labels is named after the key it stands for, from Esc and the function keys
    ''' through the digits and a few symbols.
    ''' </summary>
    Friend WithEvents lbk_Plus As System.Windows.Forms.Label
    Friend WithEvents lbk_Minus As System.Windows.Forms.Label
    Friend WithEvents lbk_0 As System.Windows.Forms.Label
    Friend WithEvents lbk_9 As System.Windows.Forms.Label
    Friend WithEvents lbk_8 As System.Windows.Forms.Label
    Friend WithEvents lbk_7 As System.Windows.Forms.Label
    Friend WithEvents lbk_6 As System.Windows.Forms.Label
    Friend WithEvents lbk_5 As System.Windows.Forms.Label
    Friend WithEvents lbk_4 As System.Windows.Forms.Label
    Friend WithEvents lbk_3 As System.Windows.Forms.Label
    Friend WithEvents lbk_2 As System.Windows.Forms.Label
    Friend WithEvents lbk_1 As System.Windows.Forms.Label
    Friend WithEvents lbk_Tilde As System.Windows.Forms.Label
    Friend WithEvents lbk_ScrLk As System.Windows.Forms.Label
    Friend WithEvents lbk_PrScr As System.Windows.Forms.Label
    Friend WithEvents lbk_F12 As System.Windows.Forms.Label
    Friend WithEvents lbk_F11 As System.Windows.Forms.Label
    Friend WithEvents lbk_F10 As System.Windows.Forms.Label
    Friend WithEvents lbk_F9 As System.Windows.Forms.Label
    Friend WithEvents lbk_F8 As System.Windows.Forms.Label
    Friend WithEvents lbk_F7 As System.Windows.Forms.Label
    Friend WithEvents lbk_F6 As System.Windows.Forms.Label
    Friend WithEvents lbk_F5 As System.Windows.Forms.Label
    Friend WithEvents lbk_F4 As System.Windows.Forms.Label
    Friend WithEvents lbk_F3 As System.Windows.Forms.Label
    Friend WithEvents lbk_F2 As System.Windows.Forms.Label
    Friend WithEvents lbk_F1 As System.Windows.Forms.Label
    Friend WithEvents lbk_Esc As System.Windows.Forms.Label
    Friend WithEvents pnlFunction As System.Windows.Forms.Panel
    Friend WithEvents lblKeyCnt As System.Windows.Forms.Label
    Friend WithEvents lblCurrentKp As System.Windows.Forms.Label
    Friend WithEvents lblCurrentMax As System.Windows.Forms.Label
    Friend WithEvents lblMaxKp As System.Windows.Forms.Label
    Friend WithEvents lblCurrentKeys As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblClearKeyCnt As System.Windows.Forms.Label
    Friend WithEvents lblMode As System.Windows.Forms.Label
    Friend WithEvents lblClearLog As System.Windows.Forms.Label
    Friend WithEvents lblCopyright As System.Windows.Forms.Label
    Friend WithEvents lblClose As System.Windows.Forms.Label
    Friend WithEvents lstMsgbox As System.Windows.Forms.ListBox

#Region "Sleep () API"

    ''' <summary>
    ''' Blocks the calling thread for the given number of milliseconds, so on the UI thread the form
    ''' neither repaints nor handles input for that time.
    ''' </summary>
    Private Declare Sub Sleep Lib "kernel32" Alias "Sleep" ( _
     ByVal dwMilliseconds As Integer)

#End Region

#Region "Declarations"

#Region "Enum Declarations"
    Private Enum Mode
        Normal
        Diagnostics
    End Enum

    Private Enum Switch
        Enable
        Disable
    End Enum

    ''' <summary>
    ''' The form starts in Normal mode with key press counting switched off.
    ''' </summary>
    Private FuncMode As Mode = Mode.Normal
    Private KeyPressCntStat As Switch = Switch.Disable
#End Region

#Region "Mode"

    ''' <summary>
    ''' Read once, when each form instance is created, from the folder of the running application.
    ''' </summary>
    Private WorkDir As String = My.Application.Info.DirectoryPath
    Private Profile As String

#End Region

#Region "Private Variables"
    Private hKbhk As MyKbhk

    'VirtualKeyFilter Count
    Private hCurrentVKF_Cnt As Integer = 0
    ''' <summary>
    ''' Counts are kept at three levels: current, current maximum and overall maximum. Each level
    ''' has a matching DateTime, which starts at DateTime.MinValue, and a String, which starts as
    ''' Nothing.
    ''' </summary>
    Private hCurrMaxVKF_Cnt As Integer = 0
    Private hMaxVKF_Cnt As Integer = 0
    Private hCurrentVKF_Dt As DateTime
    Private hCurrMaxVKF_Dt As DateTime
    Private hMaxVKF_Dt As DateTime

    Private hCurrentVKF As String = Nothing
    Private hCurrMaxVKF As String = Nothing
    Private hMaxVKF As String = Nothing

#End Region

#End Region

    ''' <summary>
    ''' The label fields are filled in by this call, so code that touches them belongs after it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if releasing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from the finalizer, where managed objects
            ' such as components must not be touched. The Nothing check skips the release when no
            ' container was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
