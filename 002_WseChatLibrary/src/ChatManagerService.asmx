<%@ WebService Language="VB" CodeBehind="ChatManagerService.vb" Class="WseChatLibrary.ChatManagerService" %>
