Namespace FlexLicense
    ''' <summary>
    ''' The calls of the FlexNet client library (the licensing vendor's native library, flexrtc) that
    ''' the form makes to check the plug-in features out and back in.
    ''' </summary>
    Public Class FlexAppProgram
        Public Shared flexMsg As String = Nothing

        Public Declare Ansi Function Initialize Lib "flexrtc" () As Integer
        ''' <summary>Returns 0 when the feature is checked out; message receives the server's answer.</summary>
        Public Declare Ansi Function CheckOut Lib "flexrtc" (ByVal feature As String, ByVal message As System.Text.StringBuilder) As Integer
        Public Declare Ansi Sub CheckIn Lib "flexrtc" (ByVal feature As String)
        Public Declare Ansi Sub CleanUp Lib "flexrtc" ()
    End Class
End Namespace
