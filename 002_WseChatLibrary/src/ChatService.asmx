<%@ WebService Language="VB" CodeBehind="ChatService.vb" Class="WseChatLibrary.ChatService" %>
