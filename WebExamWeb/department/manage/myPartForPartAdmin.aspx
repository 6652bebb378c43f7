<%@ Page Language="C#" Inherits="department_manage_myPartForPartAdmin" %>
