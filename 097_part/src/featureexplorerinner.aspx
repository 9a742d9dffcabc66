<%@ Page Language="C#" AutoEventWireup="true" Inherits="FeatureExplorerInner" %>
