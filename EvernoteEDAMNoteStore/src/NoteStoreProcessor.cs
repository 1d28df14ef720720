// The NoteStore service: the handler interface that the Processor calls, and the Processor's dispatch.
using System;
using System.Collections.Generic;
using System.IO;
using Thrift;
using Thrift.Protocol;
using Evernote.EDAM.Type;

namespace Evernote.EDAM.NoteStore
{
  public partial class NoteStore {
    /// <summary>
    /// The service behind the Processor. A method answers a declared EDAM error by throwing it; the Processor writes
    /// that error back in the reply.
    /// </summary>
    public interface Iface {
      /// <summary>
      /// Each method here has one processMap_ entry under its exact name. A new method needs a
      /// matching *_Process handler and a map entry, or requests for it get the UnknownMethod reply
      /// from Process.
      /// </summary>
      Note createNote(string authenticationToken, Note note);
      Note updateNote(string authenticationToken, Note note);
      int deleteNote(string authenticationToken, string guid);
      int expungeNote(string authenticationToken, string guid);
      int expungeNotes(string authenticationToken, List<string> noteGuids);
      int expungeInactiveNotes(string authenticationToken);
      Note copyNote(string authenticationToken, string noteGuid, string toNotebookGuid);
      List<NoteVersionId> listNoteVersions(string authenticationToken, string noteGuid);
      Note getNoteVersion(string authenticationToken, string noteGuid, int updateSequenceNum, bool withResourcesData, bool withResourcesRecognition, bool withResourcesAlternateData);
      Resource getResource(string authenticationToken, string guid, bool withData, bool withRecognition, bool withAttributes, bool withAlternateData);
      LazyMap getResourceApplicationData(string authenticationToken, string guid);
      string getResourceApplicationDataEntry(string authenticationToken, string guid, string key);
      int setResourceApplicationDataEntry(string authenticationToken, string guid, string key, string value);
      int unsetResourceApplicationDataEntry(string authenticationToken, string guid, string key);
      int updateResource(string authenticationToken, Resource resource);
      byte[] getResourceData(string authenticationToken, string guid);
      Resource getResourceByHash(string authenticationToken, string noteGuid, byte[] contentHash, bool withData, bool withRecognition, bool withAlternateData);
      byte[] getResourceRecognition(string authenticationToken, string guid);
      byte[] getResourceAlternateData(string authenticationToken, string guid);
      ResourceAttributes getResourceAttributes(string authenticationToken, string guid);
      /// <summary>
      /// The only method without an authenticationToken parameter; it takes a user id and a public
      /// URI instead.
      /// </summary>
      Notebook getPublicNotebook(int userId, string publicUri);
      SharedNotebook createSharedNotebook(string authenticationToken, SharedNotebook sharedNotebook);
      int updateSharedNotebook(string authenticationToken, SharedNotebook sharedNotebook);
      int setSharedNotebookRecipientSettings(string authenticationToken, long sharedNotebookId, SharedNotebookRecipientSettings recipientSettings);
      int sendMessageToSharedNotebookMembers(string authenticationToken, string notebookGuid, string messageText, List<string> recipients);
      List<SharedNotebook> listSharedNotebooks(string authenticationToken);
      int expungeSharedNotebooks(string authenticationToken, List<long> sharedNotebookIds);
      LinkedNotebook createLinkedNotebook(string authenticationToken, LinkedNotebook linkedNotebook);
      int updateLinkedNotebook(string authenticationToken, LinkedNotebook linkedNotebook);
    }

    public partial class Processor : Thrift.TProcessor {
      /// <summary>
      /// The signature every handler in processMap_ shares. It gets the sequence id from the
      /// request header and both protocols, with the input already read past that header.
      /// </summary>
      protected delegate void ProcessFunction(int seqid, TProtocol iprot, TProtocol oprot);

      /// <summary>
      /// Set only by the constructor; it is the object the dispatched calls end up in.
      /// </summary>
      private Iface iface_;
      /// <summary>
      /// Keys are method names exactly as they arrive in the message header. Lookup uses the
      /// default ordinal, case-sensitive string comparison, so "CreateNote" would not find
      /// createNote. It is protected, so a subclass can add or replace entries.
      /// </summary>
      protected Dictionary<string, ProcessFunction> processMap_ = new Dictionary<string, ProcessFunction>();

      public Processor(Iface iface)
      {
        // The 29 registrations below match the 29 Iface methods one for one. A misspelt key leaves
        // its method unreachable and sends its calls to the UnknownMethod path.
        iface_ = iface;
        processMap_["createNote"] = createNote_Process;
        processMap_["updateNote"] = updateNote_Process;
        processMap_["deleteNote"] = deleteNote_Process;
        processMap_["expungeNote"] = expungeNote_Process;
        processMap_["expungeNotes"] = expungeNotes_Process;
        processMap_["expungeInactiveNotes"] = expungeInactiveNotes_Process;
        processMap_["copyNote"] = copyNote_Process;
        processMap_["listNoteVersions"] = listNoteVersions_Process;
        processMap_["getNoteVersion"] = getNoteVersion_Process;
        processMap_["getResource"] = getResource_Process;
        processMap_["getResourceApplicationData"] = getResourceApplicationData_Process;
        processMap_["getResourceApplicationDataEntry"] = getResourceApplicationDataEntry_Process;
        processMap_["setResourceApplicationDataEntry"] = setResourceApplicationDataEntry_Process;
        processMap_["unsetResourceApplicationDataEntry"] = unsetResourceApplicationDataEntry_Process;
        processMap_["updateResource"] = updateResource_Process;
        processMap_["getResourceData"] = getResourceData_Process;
        processMap_["getResourceByHash"] = getResourceByHash_Process;
        processMap_["getResourceRecognition"] = getResourceRecognition_Process;
        processMap_["getResourceAlternateData"] = getResourceAlternateData_Process;
        processMap_["getResourceAttributes"] = getResourceAttributes_Process;
        processMap_["getPublicNotebook"] = getPublicNotebook_Process;
        processMap_["createSharedNotebook"] = createSharedNotebook_Process;
        processMap_["updateSharedNotebook"] = updateSharedNotebook_Process;
        processMap_["setSharedNotebookRecipientSettings"] = setSharedNotebookRecipientSettings_Process;
        processMap_["sendMessageToSharedNotebookMembers"] = sendMessageToSharedNotebookMembers_Process;
        processMap_["listSharedNotebooks"] = listSharedNotebooks_Process;
        processMap_["expungeSharedNotebooks"] = expungeSharedNotebooks_Process;
        processMap_["createLinkedNotebook"] = createLinkedNotebook_Process;
        processMap_["updateLinkedNotebook"] = updateLinkedNotebook_Process;
      }

      /// <summary>
      /// Reads one message header and hands the call to its *_Process method. A call that no method serves is read
      /// past and answered with an UnknownMethod application error. False when the stream fails.
      /// </summary>
      public bool Process(TProtocol iprot, TProtocol oprot)
      {
        // Only IOException is caught. Any other exception thrown while reading the header,
        // dispatching or writing the error reply passes to the caller of Process.
        try {
          // Reads the name, message type and sequence id. The message type is not checked before
          // dispatch.
          TMessage msg = iprot.ReadMessageBegin();
          ProcessFunction fn;
          if (!processMap_.TryGetValue(msg.Name, out fn)) {
            // Reads past the whole argument struct without decoding it. Without this, the unread
            // arguments would be parsed as the start of the next message.
            TProtocolUtil.Skip(iprot, TType.Struct);
            iprot.ReadMessageEnd();
            // The message text carries the received name, so the client sees which call was
            // refused.
            TApplicationException x = new TApplicationException(TApplicationException.ExceptionType.UnknownMethod, "No NoteStore call is named '" + msg.Name + "'");
            // The reply reuses the request's name and sequence id with message type Exception, so
            // the client can match it to the call it made.
            oprot.WriteMessageBegin(new TMessage(msg.Name, TMessageType.Exception, msg.SeqID));
            x.Write(oprot);
            oprot.WriteMessageEnd();
            // Flushing sends the error reply now rather than leaving it buffered until the next
            // write.
            oprot.Transport.Flush();
            // True because the input stream is positioned at the next message, so the caller can
            // keep reading from this connection.
            return true;
          }
          // From here the handler reads the rest of the request and writes the reply. Process adds
          // nothing after it returns.
          fn(msg.SeqID, iprot, oprot);
        } catch (IOException) {
          // False tells the caller the stream failed, for example when the connection ended
          // partway through a message.
          return false;
        }
        // Reached after every dispatched call that did not throw.
        return true;
      }
    }
  }
}
