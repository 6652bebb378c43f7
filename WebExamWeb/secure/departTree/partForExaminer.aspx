<%@ Page Language="C#" Inherits="secure_departTree_partForExaminer" %>
