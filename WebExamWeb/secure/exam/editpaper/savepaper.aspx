<%@ Page Language="C#" Inherits="WebExam.Web.secure_editpaper_savepaper" ValidateRequest="false" %>
