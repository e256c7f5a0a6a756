' Stand-in for the zip component CDUnZipNET, with the members that DENS Connect calls; the zip
' work is handed on to SharpZipLib. Setting ActionDZ runs that action and sets ErrorCode.
Imports System.IO
Imports ICSharpCode.SharpZipLib.Core
Imports ICSharpCode.SharpZipLib.Zip

Public Class CDUnZipNET

    Public Enum DUZACTION
        DUA_Open
        DUA_GetInfo
        DUA_Unzip2Mem
    End Enum

    Public Enum ERRCODE
        ERR_NONE
        ERR_FAILED
    End Enum

    Public Property ZIPFile As String
    Public Property Filespec As String
    Public Property UnZIPStringSize As Integer
    Public Property UnZIPStringSizeH As Integer
    Public Property UnZIPStringOffset As Integer
    Public Property UnZIPStringOffsetH As Integer
    Public Property DecryptFlag As Boolean
    Public Property DecryptCode As String
    Public Property QuietFlag As Boolean
    Public Property ErrorCode As ERRCODE
    Public Property zi_oSize As Integer
    Public Property UnZIPString As String

    Private m_Zip As ZipFile

    Public WriteOnly Property ActionDZ As DUZACTION
        Set(ByVal value As DUZACTION)
            ErrorCode = ERRCODE.ERR_NONE
            Try
                Select Case value
                    Case DUZACTION.DUA_Open
                        m_Zip = New ZipFile(ZIPFile)
                    Case DUZACTION.DUA_GetInfo
                        zi_oSize = CInt(m_Zip.GetEntry(Filespec).Size)
                    Case DUZACTION.DUA_Unzip2Mem
                        If DecryptFlag Then m_Zip.Password = DecryptCode
                        Dim data(UnZIPStringOffset + UnZIPStringSize - 1) As Byte
                        Using entry As Stream = m_Zip.GetInputStream(m_Zip.GetEntry(Filespec))
                            StreamUtils.ReadFully(entry, data)
                        End Using
                        m_Zip.Close()
                        UnZIPString = System.Text.Encoding.ASCII.GetString(data, UnZIPStringOffset, UnZIPStringSize)
                End Select
            Catch ex As Exception
                ErrorCode = ERRCODE.ERR_FAILED
            End Try
        End Set
    End Property

End Class
