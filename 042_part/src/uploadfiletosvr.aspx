<%@ Page Language="C#" AutoEventWireup="true" Inherits="UploadFileToSvr" %>
<!DOCTYPE html>
<html>
<head runat="server"><title></title></head>
<body>
    <form id="UploadForm" runat="server" enctype="multipart/form-data">
        <input id="FileInput" type="file" runat="server" />
        <asp:Button ID="ButtonUpload" runat="server" Text="Upload" OnClick="UploadFileClick" />
        <asp:Label ID="LabelError" runat="server" />
    </form>
</body>
</html>
