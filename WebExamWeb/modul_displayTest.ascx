<%@ Control Language="C#" Inherits="WebExam.modul_displayTest" %>
