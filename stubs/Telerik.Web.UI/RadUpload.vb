' Stand-in for Telerik's RadUpload: a file input that makes the form multipart. On a postback,
' before the buttons' Click handlers run, each posted file is checked and saved into TargetFolder.
Namespace Telerik.Web.UI

    Public Class RadUpload
        Inherits WebControl

        Public Event FileExists(sender As Object, e As Upload.UploadedFileEventArgs)

        Public Property TargetFolder As String = ""
        Public Property OverwriteExistingFiles As Boolean
        <TypeConverter(GetType(StringArrayConverter))>
        Public Property AllowedFileExtensions As String() = {}
        Public ReadOnly Property UploadedFiles As New List(Of UploadedFile)
        Public ReadOnly Property InvalidFiles As New List(Of UploadedFile)

        Public Sub New()
            ' The stub renders one plain file input with no buttons of its own, unlike Telerik's
            ' RadUpload, which renders its own styled input and buttons.
            MyBase.New(HtmlTextWriterTag.Input)
        End Sub

        Protected Overrides Sub AddAttributesToRender(writer As HtmlTextWriter)
            writer.AddAttribute(HtmlTextWriterAttribute.Type, "file")
            writer.AddAttribute(HtmlTextWriterAttribute.Name, UniqueID)
            MyBase.AddAttributesToRender(writer)
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            Page.Form.Enctype = "multipart/form-data"
        End Sub

        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            Dim files As HttpFileCollection = Page.Request.Files
            For index As Integer = 0 To files.Count - 1
                If files.GetKey(index) <> UniqueID OrElse files(index).FileName = "" Then Continue For
                Dim file As New UploadedFile(files(index))
                If file.ContentLength = 0 OrElse (AllowedFileExtensions.Length > 0 AndAlso
                        Not AllowedFileExtensions.Contains(file.GetExtension(), StringComparer.OrdinalIgnoreCase)) Then
                    InvalidFiles.Add(file)
                    Continue For
                End If
                UploadedFiles.Add(file)
                Dim folder As String = Page.Server.MapPath(TargetFolder)
                Directory.CreateDirectory(folder)
                Dim target As String = Path.Combine(folder, file.GetName())
                If IO.File.Exists(target) AndAlso Not OverwriteExistingFiles Then
                    RaiseEvent FileExists(Me, New Upload.UploadedFileEventArgs(file))
                Else
                    file.SaveAs(target)
                End If
            Next
        End Sub

    End Class

    Public Class UploadedFile
        Private ReadOnly _posted As HttpPostedFile

        Public Sub New(posted As HttpPostedFile)
            _posted = posted
        End Sub

        Public ReadOnly Property FileName As String
            Get
                Return _posted.FileName
            End Get
        End Property

        Public ReadOnly Property ContentLength As Integer
            Get
                Return _posted.ContentLength
            End Get
        End Property

        Public ReadOnly Property ContentType As String
            Get
                Return _posted.ContentType
            End Get
        End Property

        Public Function GetName() As String
            Return Path.GetFileName(FileName)
        End Function

        Public Function GetNameWithoutExtension() As String
            Return Path.GetFileNameWithoutExtension(FileName)
        End Function

        Public Function GetExtension() As String
            Return Path.GetExtension(FileName)
        End Function

        Public Sub SaveAs(fileName As String)
            _posted.SaveAs(fileName)
        End Sub

    End Class

End Namespace

Namespace Telerik.Web.UI.Upload

    Public Class UploadedFileEventArgs
        Inherits EventArgs

        Public Sub New(uploadedFile As UploadedFile)
            Me.UploadedFile = uploadedFile
        End Sub

        Public ReadOnly Property UploadedFile As UploadedFile
    End Class

End Namespace
