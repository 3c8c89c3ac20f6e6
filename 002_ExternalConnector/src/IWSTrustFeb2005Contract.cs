/*
 * A WCF contract for the WS-Trust February 2005 Issue request, sent encrypted and signed.
 */
using System;
using System.Net.Security;
using System.ServiceModel;
using System.ServiceModel.Channels;

[ServiceContract]
public interface IWSTrustFeb2005Contract
{
    [OperationContract(ProtectionLevel = ProtectionLevel.EncryptAndSign, Action = "http://schemas.xmlsoap.org/ws/2005/02/trust/RST/Issue", ReplyAction = "http://schemas.xmlsoap.org/ws/2005/02/trust/RSTR/Issue", AsyncPattern = true)]
    IAsyncResult BeginIssue(Message request, AsyncCallback callback, object state);

    /// <summary>
    /// Takes the IAsyncResult returned by BeginIssue and yields the reply message.
    /// </summary>
    Message EndIssue(IAsyncResult asyncResult);
}
