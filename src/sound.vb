Public Class Sound
    Inherits Helpers

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' This routine plays a sound file
    ''' </summary>
    ''' <param name="strFileName">Sound file to play </param>
    Public Sub Play(ByVal strFileName As String)
        Helpers.PlaySound(strFileName & ControlChars.NullChar, System.IntPtr.Zero, PlaySoundFlags.SND_FILENAME)
    End Sub
End Class
