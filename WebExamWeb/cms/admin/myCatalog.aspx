<%@ Page Language="C#" Inherits="WebExam.Web.cms_admin_myCatalog" %>
