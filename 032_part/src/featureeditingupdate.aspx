<%@ Page Language="C#" AutoEventWireup="true" Inherits="FeatureEditingUpdate" %>
