<%@ Page Language="C#" AutoEventWireup="true" Inherits="Redlining" %>
