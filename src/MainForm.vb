' Declares the fields for a form's controls and its background worker, so other code in the class
' can reach them by name. Because each field is WithEvents, a method with a Handles clause on it
' receives that control's events, and assigning a new object to the field moves those handlers to
' it. Imports System.ComponentModel supplies the BackgroundWorker type.
Imports System.ComponentModel

Partial Public NotInheritable Class MainForm
    Inherits Form

    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so controls should be touched only from ProgressChanged
    ''' or RunWorkerCompleted, which run on the starting UI thread when it has a synchronization
    ''' context.
    ''' </summary>
    Friend WithEvents Worker As BackgroundWorker
    Friend WithEvents PrimaryButton As Button
    Friend WithEvents FirstLabel As Label
    Friend WithEvents SecondLabel As Label
    Friend WithEvents FirstTextBox As TextBox
    Friend WithEvents SecondTextBox As TextBox
    Friend WithEvents SecondButton As Button
    Friend WithEvents ThirdButton As Button
    Friend WithEvents ThirdLabel As Label
    Friend WithEvents FourthLabel As Label
    ''' <summary>
    ''' Value is a Decimal kept between Minimum and Maximum, so a reader needs a conversion before
    ''' using it as an Integer.
    ''' </summary>
    Friend WithEvents FirstNumericUpDown As NumericUpDown
    Friend WithEvents SecondNumericUpDown As NumericUpDown
    Friend WithEvents FirstGroupBox As GroupBox
    Friend WithEvents SecondGroupBox As GroupBox
    Friend WithEvents ThirdGroupBox As GroupBox
    Friend WithEvents FourthButton As Button
    Friend WithEvents FifthButton As Button
    Friend WithEvents SixthButton As Button
    Friend WithEvents SeventhButton As Button
    Friend WithEvents EighthButton As Button
    Friend WithEvents NinthButton As Button
    Friend WithEvents TenthButton As Button
    Friend WithEvents EleventhButton As Button
    Friend WithEvents TwelfthButton As Button
    Friend WithEvents ThirteenthButton As Button
    Friend WithEvents FourteenthButton As Button
    Friend WithEvents FifteenthButton As Button
    Friend WithEvents SixteenthButton As Button
    Friend WithEvents SeventeenthButton As Button
    Friend WithEvents EighteenthButton As Button
    Friend WithEvents NineteenthButton As Button
    Friend WithEvents TwentiethButton As Button
    Friend WithEvents TwentyFirstButton As Button
    Friend WithEvents TwentySecondButton As Button
    Friend WithEvents TwentyThirdButton As Button
    Friend WithEvents TwentyFourthButton As Button
    Friend WithEvents TwentyFifthButton As Button
    Friend WithEvents TwentySixthButton As Button
    Friend WithEvents TwentySeventhButton As Button
    Friend WithEvents TwentyEighthButton As Button
    Friend WithEvents TwentyNinthButton As Button
    Friend WithEvents ThirtiethButton As Button
    Friend WithEvents ThirtyFirstButton As Button
    Friend WithEvents FourthGroupBox As GroupBox
    Friend WithEvents ThirtySecondButton As Button
    Friend WithEvents ThirtyThirdButton As Button
    Friend WithEvents FifthGroupBox As GroupBox
    Friend WithEvents ThirtyFourthButton As Button
    Friend WithEvents ThirtyFifthButton As Button
    Friend WithEvents ThirtySixthButton As Button
    Friend WithEvents ThirtySeventhButton As Button
    Friend WithEvents SixthGroupBox As GroupBox
    Friend WithEvents SeventhGroupBox As GroupBox
    ''' <summary>
    ''' The ActiveX wrapper needs the Windows Media Player component registered on the machine, or
    ''' creating the control fails at run time.
    ''' </summary>
    Friend WithEvents MediaPlayer As AxWMPLib.AxWindowsMediaPlayer
    Friend WithEvents EighthGroupBox As GroupBox
    Friend WithEvents LocalMediaTabControl As TabControl
    Friend WithEvents LocalMusicTabPage As TabPage
    Friend WithEvents LocalVideoTabPage As TabPage
    Friend WithEvents LocalPicturesTabPage As TabPage
    Friend WithEvents NinthGroupBox As GroupBox
    Friend WithEvents DeviceMediaGroupBox As GroupBox
    Friend WithEvents DeviceMediaTabControl As TabControl
    Friend WithEvents DeviceVideoTabPage As TabPage
End Class
