<%@ Control Language="VB" AutoEventWireup="false" CodeFile="Measure.ascx.vb" Inherits="Measure" %>
