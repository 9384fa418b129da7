<%@ Page AutoEventWireup="false" Inherits="documents" %>
