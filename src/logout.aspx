<%@ Page Language="C#" AutoEventWireup="false" Inherits="Logout" %>
