<%@ Control Language="C#" AutoEventWireup="true" CodeFile="Measure.ascx.cs" Inherits="Measure" %>
