<%@ Page Language="C#" Inherits="secure_subjectTree_subjectForCMSAdmin" %>
