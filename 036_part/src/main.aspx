<%@ Page Language="C#" AutoEventWireup="true" Inherits="Main" %>
