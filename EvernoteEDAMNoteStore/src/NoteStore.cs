/*
 * Serves the note store calls on the receiving side of a Thrift connection. Each *_Process method
 * reads one request's argument struct from iprot and passes its fields to the method of the same
 * name on iface_. It then writes the outcome to oprot as a Reply message. The declared service
 * errors that iface_ throws are caught and stored in the result struct, so they reach the caller
 * as typed results rather than ending the method. The methods share no state beyond iface_ and the
 * two protocols, and each keeps one fixed order: read arguments, end the read, invoke, begin the
 * reply, write the result, end the reply, flush.
 */
using System;
using Thrift;
using Thrift.Collections;
using Thrift.Protocol;
using Thrift.Transport;

namespace Evernote.EDAM.NoteStore
{
  public partial class NoteStore {
    public partial class Processor : Thrift.TProcessor {
      /// <summary>
      /// Handles one createNote request. The method starts reading straight at the argument struct,
      /// so the message header must already have been consumed before it is called. seqid is that
      /// request's sequence number and is sent back unchanged.
      /// </summary>
      public void createNote_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        createNote_args args = new createNote_args();
        // args.Read consumes the argument struct from iprot. It has to run before ReadMessageEnd
        // so that the parts of the incoming message are read in the order they were written.
        args.Read(iprot);
        // Closes the incoming message before any reply bytes are produced, which leaves iprot
        // positioned after this request.
        iprot.ReadMessageEnd();
        createNote_result result = new createNote_result();
        // Only the three declared error types are caught here. Any other exception leaves the
        // method before WriteMessageBegin, so no reply at all is written for that request.
        try {
          result.Success = iface_.createNote(args.AuthenticationToken, args.Note);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          // When iface_ throws, the assignment to Success never happens. For example, if
          // createNote throws EDAMUserException, Success keeps its initial value and only
          // UserException is set before the reply is written.
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        // The reply carries the call name and the request's own seqid, so a caller with several
        // calls outstanding can pair this reply with its request. Both must therefore match what
        // was received.
        oprot.WriteMessageBegin(new TMessage("createNote", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        // Flush pushes the encoded reply out of any buffering in the transport. Without it, the
        // bytes may stay unsent while the caller waits for them.
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Follows the same read, invoke, reply order as createNote_Process, taking the token and the
      /// edited note from updateNote_args.
      /// </summary>
      public void updateNote_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        updateNote_args args = new updateNote_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        updateNote_result result = new updateNote_result();
        try {
          // Success receives iface_.updateNote's return value only when the call completes. A
          // caught error skips this line, and the catch below records that error instead.
          result.Success = iface_.updateNote(args.AuthenticationToken, args.Note);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        // The name string must stay "updateNote" to match the call being answered. Copying another
        // handler's block without changing this literal would label the reply with the wrong call.
        oprot.WriteMessageBegin(new TMessage("updateNote", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles deleteNote, which identifies the note by its Guid rather than by passing a full
      /// note object.
      /// </summary>
      public void deleteNote_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        deleteNote_args args = new deleteNote_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        deleteNote_result result = new deleteNote_result();
        try {
          // Whatever iface_.deleteNote returns is stored as-is in Success. This handler does not
          // inspect or transform the value.
          result.Success = iface_.deleteNote(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        // Writing starts only after the try block has finished, so the reply holds either the
        // return value or exactly one caught exception.
        oprot.WriteMessageBegin(new TMessage("deleteNote", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles expungeNote. It has the same arguments and the same three caught error types as
      /// deleteNote_Process, but calls iface_.expungeNote.
      /// </summary>
      public void expungeNote_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        expungeNote_args args = new expungeNote_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        expungeNote_result result = new expungeNote_result();
        try {
          // The token and Guid are forwarded unchanged; any checking of them is left to iface_.
          result.Success = iface_.expungeNote(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("expungeNote", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles expungeNotes, which takes a whole collection of note GUIDs in a single request.
      /// </summary>
      public void expungeNotes_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        expungeNotes_args args = new expungeNotes_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        expungeNotes_result result = new expungeNotes_result();
        try {
          // args.NoteGuids is passed as one collection, so the entire batch produces one result
          // object. A single thrown error replaces Success for the whole batch, not just for one
          // GUID.
          result.Success = iface_.expungeNotes(args.AuthenticationToken, args.NoteGuids);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        // One reply is written per request, however many GUIDs the request carried.
        oprot.WriteMessageBegin(new TMessage("expungeNotes", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles expungeInactiveNotes, which takes only the authentication token.
      /// </summary>
      public void expungeInactiveNotes_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        expungeInactiveNotes_args args = new expungeInactiveNotes_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        expungeInactiveNotes_result result = new expungeInactiveNotes_result();
        try {
          // The call gets no identifier beyond the token, so its scope is decided entirely by
          // iface_.
          result.Success = iface_.expungeInactiveNotes(args.AuthenticationToken);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          // Only user and system errors are caught here. An EDAMNotFoundException from iface_
          // would leave the method uncaught, and no reply would be written.
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("expungeInactiveNotes", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles copyNote. It reads a source note GUID and a destination notebook GUID.
      /// </summary>
      public void copyNote_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        copyNote_args args = new copyNote_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        copyNote_result result = new copyNote_result();
        try {
          // The arguments go in the order token, NoteGuid, ToNotebookGuid, matching the parameter
          // order of iface_.copyNote.
          result.Success = iface_.copyNote(args.AuthenticationToken, args.NoteGuid, args.ToNotebookGuid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("copyNote", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles listNoteVersions for a single note named by NoteGuid.
      /// </summary>
      public void listNoteVersions_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        listNoteVersions_args args = new listNoteVersions_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        listNoteVersions_result result = new listNoteVersions_result();
        try {
          // The collection returned by iface_ is placed in Success as a single value and
          // serialised by result.Write below.
          result.Success = iface_.listNoteVersions(args.AuthenticationToken, args.NoteGuid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("listNoteVersions", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getNoteVersion. After UpdateSequenceNum, three flags select which parts of the
      /// note's resources come back.
      /// </summary>
      public void getNoteVersion_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getNoteVersion_args args = new getNoteVersion_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getNoteVersion_result result = new getNoteVersion_result();
        try {
          // The With* flags are passed by position: resource data, then recognition, then
          // alternate data. Reordering them here would silently request different content.
          result.Success = iface_.getNoteVersion(args.AuthenticationToken, args.NoteGuid, args.UpdateSequenceNum, args.WithResourcesData, args.WithResourcesRecognition, args.WithResourcesAlternateData);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getNoteVersion", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResource, which fetches one resource by Guid with four content flags.
      /// </summary>
      public void getResource_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResource_args args = new getResource_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResource_result result = new getResource_result();
        try {
          // The four flags go in the order data, recognition, attributes, alternate data. This
          // order differs from getResourceByHash_Process, which has no attributes flag.
          result.Success = iface_.getResource(args.AuthenticationToken, args.Guid, args.WithData, args.WithRecognition, args.WithAttributes, args.WithAlternateData);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResource", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceApplicationData, which takes only the token and the resource Guid.
      /// </summary>
      public void getResourceApplicationData_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceApplicationData_args args = new getResourceApplicationData_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceApplicationData_result result = new getResourceApplicationData_result();
        try {
          // No key is passed here, unlike the entry-level handlers that follow; what comes back is
          // whatever iface_ returns for the resource as a whole.
          result.Success = iface_.getResourceApplicationData(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceApplicationData", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceApplicationDataEntry, which narrows the lookup to one Key on the
      /// resource named by Guid.
      /// </summary>
      public void getResourceApplicationDataEntry_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceApplicationDataEntry_args args = new getResourceApplicationDataEntry_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceApplicationDataEntry_result result = new getResourceApplicationDataEntry_result();
        try {
          // Guid and Key are forwarded in that order. An empty or unknown key is passed through to
          // iface_, and any declared error it raises comes back as a result field.
          result.Success = iface_.getResourceApplicationDataEntry(args.AuthenticationToken, args.Guid, args.Key);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceApplicationDataEntry", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles setResourceApplicationDataEntry. It carries a Value in addition to the Guid and
      /// Key used by the getter.
      /// </summary>
      public void setResourceApplicationDataEntry_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        setResourceApplicationDataEntry_args args = new setResourceApplicationDataEntry_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        setResourceApplicationDataEntry_result result = new setResourceApplicationDataEntry_result();
        try {
          // The parameter order is token, Guid, Key, Value. The return value of iface_ is sent
          // back as Success, just as for the read-only calls.
          result.Success = iface_.setResourceApplicationDataEntry(args.AuthenticationToken, args.Guid, args.Key, args.Value);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("setResourceApplicationDataEntry", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles unsetResourceApplicationDataEntry. Its arguments match the getter's (token, Guid,
      /// Key), but it calls the unset method on iface_.
      /// </summary>
      public void unsetResourceApplicationDataEntry_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        unsetResourceApplicationDataEntry_args args = new unsetResourceApplicationDataEntry_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        unsetResourceApplicationDataEntry_result result = new unsetResourceApplicationDataEntry_result();
        try {
          // The same Guid and Key that were read from args are forwarded without any change.
          result.Success = iface_.unsetResourceApplicationDataEntry(args.AuthenticationToken, args.Guid, args.Key);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("unsetResourceApplicationDataEntry", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles updateResource, which sends a whole Resource object rather than an identifier.
      /// </summary>
      public void updateResource_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        updateResource_args args = new updateResource_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        updateResource_result result = new updateResource_result();
        try {
          // args.Resource is passed as read from the wire. This handler does not inspect it.
          result.Success = iface_.updateResource(args.AuthenticationToken, args.Resource);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("updateResource", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceData, which takes only the token and the resource Guid, with no
      /// selection flags.
      /// </summary>
      public void getResourceData_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceData_args args = new getResourceData_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceData_result result = new getResourceData_result();
        try {
          // The return value goes into Success unchanged. A caught error leaves Success
          // unassigned.
          result.Success = iface_.getResourceData(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceData", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceByHash. The resource is located by NoteGuid together with ContentHash,
      /// not by its own Guid.
      /// </summary>
      public void getResourceByHash_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceByHash_args args = new getResourceByHash_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceByHash_result result = new getResourceByHash_result();
        try {
          // Only three flags follow ContentHash: data, recognition, then alternate data. There is
          // no attributes flag, unlike getResource_Process.
          result.Success = iface_.getResourceByHash(args.AuthenticationToken, args.NoteGuid, args.ContentHash, args.WithData, args.WithRecognition, args.WithAlternateData);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceByHash", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceRecognition for one resource Guid.
      /// </summary>
      public void getResourceRecognition_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceRecognition_args args = new getResourceRecognition_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceRecognition_result result = new getResourceRecognition_result();
        try {
          // Forwards only the token and Guid and records either the return value or one of the
          // three declared errors.
          result.Success = iface_.getResourceRecognition(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceRecognition", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceAlternateData for one resource Guid, with the same argument pair as
      /// getResourceRecognition_Process.
      /// </summary>
      public void getResourceAlternateData_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceAlternateData_args args = new getResourceAlternateData_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceAlternateData_result result = new getResourceAlternateData_result();
        try {
          // The token and Guid come from args in the order they were read.
          result.Success = iface_.getResourceAlternateData(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceAlternateData", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getResourceAttributes, the last of the single-resource getters that take only a
      /// token and a Guid.
      /// </summary>
      public void getResourceAttributes_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getResourceAttributes_args args = new getResourceAttributes_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getResourceAttributes_result result = new getResourceAttributes_result();
        try {
          // As in the other getters, iface_'s return value is stored in Success only if the call
          // completes.
          result.Success = iface_.getResourceAttributes(args.AuthenticationToken, args.Guid);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getResourceAttributes", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles getPublicNotebook. This is the only call in this set whose arguments carry no
      /// authentication token: it reads UserId and PublicUri instead.
      /// </summary>
      public void getPublicNotebook_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        getPublicNotebook_args args = new getPublicNotebook_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        getPublicNotebook_result result = new getPublicNotebook_result();
        try {
          // UserId and PublicUri are passed in that order to iface_.getPublicNotebook.
          result.Success = iface_.getPublicNotebook(args.UserId, args.PublicUri);
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        }
        oprot.WriteMessageBegin(new TMessage("getPublicNotebook", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles createSharedNotebook with the token and a SharedNotebook object.
      /// </summary>
      public void createSharedNotebook_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        createSharedNotebook_args args = new createSharedNotebook_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        createSharedNotebook_result result = new createSharedNotebook_result();
        try {
          result.Success = iface_.createSharedNotebook(args.AuthenticationToken, args.SharedNotebook);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("createSharedNotebook", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles updateSharedNotebook, which takes the same argument pair and the same catch order
      /// as createSharedNotebook_Process.
      /// </summary>
      public void updateSharedNotebook_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        updateSharedNotebook_args args = new updateSharedNotebook_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        updateSharedNotebook_result result = new updateSharedNotebook_result();
        try {
          // The return value of iface_.updateSharedNotebook becomes Success. Any of the three
          // declared errors takes its place instead.
          result.Success = iface_.updateSharedNotebook(args.AuthenticationToken, args.SharedNotebook);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("updateSharedNotebook", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles setSharedNotebookRecipientSettings. The target is chosen by SharedNotebookId
      /// rather than by a GUID.
      /// </summary>
      public void setSharedNotebookRecipientSettings_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        setSharedNotebookRecipientSettings_args args = new setSharedNotebookRecipientSettings_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        setSharedNotebookRecipientSettings_result result = new setSharedNotebookRecipientSettings_result();
        try {
          // The arguments go in the order token, SharedNotebookId, RecipientSettings, matching
          // iface_'s parameter order.
          result.Success = iface_.setSharedNotebookRecipientSettings(args.AuthenticationToken, args.SharedNotebookId, args.RecipientSettings);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("setSharedNotebookRecipientSettings", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles sendMessageToSharedNotebookMembers, which reads a notebook GUID, the message text
      /// and a recipients collection.
      /// </summary>
      public void sendMessageToSharedNotebookMembers_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        sendMessageToSharedNotebookMembers_args args = new sendMessageToSharedNotebookMembers_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        sendMessageToSharedNotebookMembers_result result = new sendMessageToSharedNotebookMembers_result();
        try {
          // NotebookGuid, MessageText and Recipients are passed by position in that order.
          // Swapping two arguments of the same type would not be caught when the code compiles.
          result.Success = iface_.sendMessageToSharedNotebookMembers(args.AuthenticationToken, args.NotebookGuid, args.MessageText, args.Recipients);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("sendMessageToSharedNotebookMembers", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles listSharedNotebooks, which, like expungeInactiveNotes, takes only the token.
      /// Unlike that handler, it catches all three declared error types.
      /// </summary>
      public void listSharedNotebooks_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        listSharedNotebooks_args args = new listSharedNotebooks_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        listSharedNotebooks_result result = new listSharedNotebooks_result();
        try {
          // The returned collection goes out as a single Success value.
          result.Success = iface_.listSharedNotebooks(args.AuthenticationToken);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("listSharedNotebooks", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles expungeSharedNotebooks, which takes a collection of shared notebook ids in one
      /// request.
      /// </summary>
      public void expungeSharedNotebooks_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        expungeSharedNotebooks_args args = new expungeSharedNotebooks_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        expungeSharedNotebooks_result result = new expungeSharedNotebooks_result();
        try {
          // args.SharedNotebookIds is forwarded whole, so the batch yields one result or one
          // caught error, not one per id.
          result.Success = iface_.expungeSharedNotebooks(args.AuthenticationToken, args.SharedNotebookIds);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("expungeSharedNotebooks", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles createLinkedNotebook with the token and a LinkedNotebook object.
      /// </summary>
      public void createLinkedNotebook_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        createLinkedNotebook_args args = new createLinkedNotebook_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        createLinkedNotebook_result result = new createLinkedNotebook_result();
        try {
          // The LinkedNotebook read from the wire is forwarded to iface_ without any change.
          result.Success = iface_.createLinkedNotebook(args.AuthenticationToken, args.LinkedNotebook);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("createLinkedNotebook", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        oprot.Transport.Flush();
      }

      /// <summary>
      /// Handles updateLinkedNotebook with the same argument pair and catch order as
      /// createLinkedNotebook_Process.
      /// </summary>
      public void updateLinkedNotebook_Process(int seqid, TProtocol iprot, TProtocol oprot)
      {
        updateLinkedNotebook_args args = new updateLinkedNotebook_args();
        args.Read(iprot);
        iprot.ReadMessageEnd();
        updateLinkedNotebook_result result = new updateLinkedNotebook_result();
        try {
          // The result field is set either by this return value or by one of the three catches
          // below, never by both.
          result.Success = iface_.updateLinkedNotebook(args.AuthenticationToken, args.LinkedNotebook);
        } catch (Evernote.EDAM.Error.EDAMUserException userException) {
          result.UserException = userException;
        } catch (Evernote.EDAM.Error.EDAMNotFoundException notFoundException) {
          result.NotFoundException = notFoundException;
        } catch (Evernote.EDAM.Error.EDAMSystemException systemException) {
          result.SystemException = systemException;
        }
        oprot.WriteMessageBegin(new TMessage("updateLinkedNotebook", TMessageType.Reply, seqid));
        result.Write(oprot);
        oprot.WriteMessageEnd();
        // As in every handler, the flush is the last step. Until it runs, the reply may remain in
        // the transport's buffer.
        oprot.Transport.Flush();
      }
    }
  }
}
