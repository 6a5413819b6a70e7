Imports System.Runtime.InteropServices
Imports System.IO
''' <summary>
''' Plays wave files embedded as resources in this assembly.
''' </summary>
Public Class SoundClass
    Public Const SND_ASYNC As Int32 = &H1 ' play asynchronously
    Public Const SND_SYNC As Int32 = &H2  ' play synchronously
    Public Const SND_MEMORY As Int32 = &H4  ' lpszSoundName points to a memory file

    <DllImport("winmm.dll", EntryPoint:="PlaySound", SetLastError:=True, _
         CharSet:=CharSet.Ansi, ExactSpelling:=True, _
         CallingConvention:=CallingConvention.StdCall)> _
    Public Shared Function PlaySound(ByVal data() As Byte, ByVal hMod As IntPtr, ByVal dwFlags As Integer) As Boolean
    End Function

    Public Shared Sub PlayWavResource(ByVal wav As String, Optional ByVal Synchronous As Boolean = False)
        Dim File As String

        ' NOTE: In the C++ version, we use LoadResource() and 
        ' LockResource() to ensure the resource is available
        ' and to get a pointer to the in-memory resource.
        ' However, in .Net, as long as we keep a reference 
        ' to Stream, the resource will stay in the file. 

        Dim thisAssembly As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly

        File = thisAssembly.GetName.Name.ToString
        File = "IxriVio"
        ' Names use the fixed prefix "IxriVio.", so wav must be the embedded name after it,
        ' such as "beep.wav" giving "IxriVio.beep.wav".
        Dim str As Stream = thisAssembly.GetManifestResourceStream(File + "." + wav)

        ' A missing resource gives Nothing, and then nothing plays and no error is raised.
        If (Not str Is Nothing) AndAlso str.CanRead Then
            Dim mydata() As Byte = New Byte(CInt(str.Length)) {}
            str.Read(mydata, 0, CInt(str.Length))

            ' WaitToComplete blocks the caller until the sound has finished.
            My.Computer.Audio.Play(mydata, If(Synchronous, Microsoft.VisualBasic.AudioPlayMode.WaitToComplete, Microsoft.VisualBasic.AudioPlayMode.Background))
        End If

    End Sub
End Class
