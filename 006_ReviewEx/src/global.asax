<%@ Application Language="C#" Inherits="ReviewEx.Global" %>
