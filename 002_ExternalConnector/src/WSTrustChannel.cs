/*
 * Exposes a WCF client for the Feb 2005 WS-Trust contract that passes raw Issue request messages
 * straight through to the underlying channel.
 */
using System;

internal class WSTrustChannel : System.ServiceModel.ClientBase<IWSTrustFeb2005Contract>, IWSTrustFeb2005Contract
{
  public WSTrustChannel(System.ServiceModel.Channels.Binding binding, System.ServiceModel.EndpointAddress remoteAddress) :
    base(binding, remoteAddress)
  {
  }

  public System.IAsyncResult BeginIssue(System.ServiceModel.Channels.Message request, System.AsyncCallback callback, object state)
  {
    return base.Channel.BeginIssue(request, callback, state);
  }

  public System.ServiceModel.Channels.Message EndIssue(System.IAsyncResult asyncResult)
  {
    // Must receive the IAsyncResult returned by the matching BeginIssue call.
    return base.Channel.EndIssue(asyncResult);
  }
}
