' Saves and restores a window's position, size and show state as XML text, using the user32
' GetWindowPlacement and SetWindowPlacement calls. GetPlacement reads the placement into
' S_WINDOWPLACEMENT and serializes it with the shared XmlSerializer. SetPlacement deserializes
' that same text back into the structure and applies it to a window. Both methods share the
' serializer and the UTF-8 encoding, so text returned by GetPlacement is the input SetPlacement
' expects.
Imports System.Runtime.InteropServices
Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization


Public NotInheritable Class WindowPlacement
   ' RECT structure required by WINDOWPLACEMENT structure 
   <Serializable()> _
   Public Structure S_RECT
      Public Left As Integer
      Public Top As Integer
      Public Right As Integer
      Public Bottom As Integer
   
      Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
         Me.Left = left
         Me.Top = top
         Me.Right = right
         Me.Bottom = bottom
      End Sub
   End Structure

   ' POINT structure required by WINDOWPLACEMENT structure 
   <Serializable()> _
   Public Structure S_POINT
      Public X As Integer
      Public Y As Integer

        Public Sub New(ByVal x As Integer, ByVal y As Integer)
            Me.X = x
            Me.Y = y
        End Sub
   End Structure

   ' WINDOWPLACEMENT stores the position, size, and state of a window 
   <Serializable()> _
   Public Structure S_WINDOWPLACEMENT
      Public length As Integer
      Public flags As Integer
      Public showCmd As Integer
      Public minPosition As S_POINT
      Public maxPosition As S_POINT
      Public normalPosition As S_RECT
   End Structure

   Private Declare Function SetWindowPlacement Lib "user32.dll" Alias "SetWindowPlacement" (ByVal hWnd As IntPtr, <[In]()> ByRef lpwndpl As S_WINDOWPLACEMENT) As Boolean
   Private Declare Function GetWindowPlacement Lib "user32.dll" Alias "GetWindowPlacement" (ByVal hWnd As IntPtr, ByRef lpwndpl As S_WINDOWPLACEMENT) As Boolean

   Private Const SW_SHOWNORMAL As Integer = 1
   Private Const SW_SHOWMINIMIZED As Integer = 2

   Private Shared encoding As Encoding = New UTF8Encoding()
   Private Shared serializer As XmlSerializer = New XmlSerializer(GetType(S_WINDOWPLACEMENT))

   ''' <summary>
   ''' No instances are created; everything is reached through the shared methods.
   ''' </summary>
   Private Sub New()
   End Sub

   Public Shared Sub SetPlacement(ByVal windowHandle As IntPtr, ByVal placementXml As String)
      ' Null or empty text means no placement was saved, so the window is left untouched.
      If String.IsNullOrEmpty(placementXml) Then
         Return
      End If

      Dim xmlBytes() As Byte = encoding.GetBytes(placementXml)
      Try
         Dim placement As S_WINDOWPLACEMENT
         Using memoryStream As New MemoryStream(xmlBytes)
            placement = CType(serializer.Deserialize(memoryStream), S_WINDOWPLACEMENT)
         End Using

         ' The native call expects length to hold the structure size, so it is set from the
         ' marshalled size rather than taken from the XML; flags are cleared so no stored option
         ' flags are applied.
         placement.length = Marshal.SizeOf(GetType(S_WINDOWPLACEMENT))
         placement.flags = 0
         ' A window saved while minimized is restored as shown normal instead, e.g. showCmd 2
         ' becomes 1; every other value passes through unchanged.
         placement.showCmd = If((placement.showCmd = SW_SHOWMINIMIZED), SW_SHOWNORMAL, placement.showCmd)
         SetWindowPlacement(windowHandle, placement)
      Catch ex As InvalidOperationException
         ' Parsing placement XML failed. Fail silently.
      End Try
   End Sub

   ''' <summary>
   ''' Returns the current placement as XML text that SetPlacement accepts. Throws when the
   ''' placement cannot be read, so no zeroed placement is ever returned.
   ''' </summary>
   Public Shared Function GetPlacement(ByVal windowHandle As IntPtr) As String
      Dim placement As New S_WINDOWPLACEMENT()
      ' length must hold the structure size before the native call reads into the structure.
      placement.length = Marshal.SizeOf(GetType(S_WINDOWPLACEMENT))
      ' The parameterless Win32Exception picks up the last Win32 error code from the failed call.
      If Not GetWindowPlacement(windowHandle, placement) Then Throw New System.ComponentModel.Win32Exception()

      Using memoryStream As New MemoryStream()
         ' The writer emits ASCII bytes, which the shared UTF-8 encoding decodes unchanged,
         ' because ASCII is a subset of UTF-8.
         Using xmlTextWriter As New XmlTextWriter(memoryStream, Encoding.ASCII)
            serializer.Serialize(xmlTextWriter, placement)
            Dim xmlBytes() As Byte = memoryStream.ToArray()
            GetPlacement = encoding.GetString(xmlBytes)
         End Using
      End Using
   End Function
End Class
