<%@ Page Language="C#" Inherits="WebExam.Web.secure_serverFiles_getFolderChildren" %>
