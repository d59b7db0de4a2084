' Finds a COM object already running under a ProgID. The ProgID is first turned into a CLSID with
' CLSIDFromProgIDEx, and the running instance is then requested through GetActiveObject. A failing
' HRESULT at either step gives Nothing, or an exception when throwOnError is set.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes

Public Class MarshalHelper

    <DllImport("ole32", EntryPoint:="CLSIDFromProgIDEx")>
    Private Shared Function CLSIDFromProgIDEx(<MarshalAs(UnmanagedType.LPWStr)> lpszProgID As String, <Out> ByRef lpclsid As Guid) As Integer
    End Function

    <DllImport("oleaut32", EntryPoint:="GetActiveObject")>
    Private Shared Function GetActiveObject(<MarshalAs(UnmanagedType.LPStruct)> rclsid As Guid, pvReserved As IntPtr, <MarshalAs(UnmanagedType.IUnknown)> <Out> ByRef ppunk As Object) As Integer
    End Function

    Public Shared Function GetActiveObject(progId As String, Optional throwOnError As Boolean = False) As Object
        If progId Is Nothing Then Throw New ArgumentNullException(NameOf(progId))

        Dim clsid As Guid
        Dim hr = CLSIDFromProgIDEx(progId, clsid)
        ' A negative HRESULT signals failure, such as an unregistered ProgID.
        If hr < 0 Then
            If throwOnError Then Marshal.ThrowExceptionForHR(hr)
            Return Nothing
        End If

        Dim obj As Object = Nothing
        ' Calls the private overload that takes a Guid. The reserved argument must be zero.
        hr = GetActiveObject(clsid, IntPtr.Zero, obj)
        If hr < 0 Then
            If throwOnError Then Marshal.ThrowExceptionForHR(hr)
            Return Nothing
        End If

        Return obj
    End Function

End Class
