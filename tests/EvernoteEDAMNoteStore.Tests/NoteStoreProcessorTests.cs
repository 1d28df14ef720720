/*
 * Runs the NoteStore Thrift processor entirely in memory. Requests are written with a binary
 * protocol into one MemoryStream. The processor reads them and writes its replies into a second
 * stream, and the test then reads those replies back and checks them. MemoryNoteStore is the
 * handler behind the processor. Its createNote and getResource work over two dictionaries,
 * expungeInactiveNotes always throws EDAMNotFoundException, and every other member throws
 * NotImplementedException.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using Evernote.EDAM.Error;
using Evernote.EDAM.NoteStore;
using Evernote.EDAM.Type;
using Thrift;
using Thrift.Collections;
using Thrift.Protocol;
using Thrift.Transport;
using Xunit;

public class NoteStoreProcessorTests
{
  /// <summary>A NoteStore over two dictionaries: notes by guid and resources by guid.</summary>
  class MemoryNoteStore : NoteStore.Iface
  {
    /// <summary>
    /// Keyed by the guid that createNote generates; its Count before an insert gives the new note's
    /// update sequence number.
    /// </summary>
    public Dictionary<string, Note> Notes = new Dictionary<string, Note>();
    /// <summary>
    /// Keyed by each resource's own Guid as sent by the client, so a later resource with the same
    /// Guid replaces the earlier one.
    /// </summary>
    public Dictionary<string, Resource> Resources = new Dictionary<string, Resource>();

    /// <summary>
    /// Mutates the received Note in place (guid, sequence number, NoteGuid of each resource) and
    /// returns that same object, so the reply carries every change.
    /// </summary>
    public Note createNote(string authenticationToken, Note note)
    {
      note.Guid = Guid.NewGuid().ToString();
      // Count is read before the insert, so in an empty store the first note gets 1 and the second
      // gets 2; the first test expects 1.
      note.UpdateSequenceNum = Notes.Count + 1;
      Notes[note.Guid] = note;
      // A note without a Resources list is stored with nothing to register; each listed resource
      // is stamped with the new note's guid so getResource can find it.
      foreach (Resource resource in note.Resources ?? new List<Resource>()) {
        resource.NoteGuid = note.Guid;
        Resources[resource.Guid] = resource;
      }
      return note;
    }

    public Resource getResource(string authenticationToken, string guid, bool withData, bool withRecognition, bool withAttributes, bool withAlternateData)
    {
      Resource resource;
      // The with* flags are ignored and the stored object is returned as is; an unknown guid
      // throws the not-found error that getResource declares, so the processor sends it back
      // inside the result instead of failing.
      if (!Resources.TryGetValue(guid, out resource)) throw new EDAMNotFoundException { Identifier = "Resource.guid", Key = guid };
      return resource;
    }

    /// <summary>
    /// Always throws, so the third test can see what Process does with an error that it does not
    /// write back as a reply.
    /// </summary>
    public int expungeInactiveNotes(string authenticationToken) { throw new EDAMNotFoundException { Identifier = "Note" }; }

    /// <summary>
    /// None of these tests calls the members from here on.
    /// </summary>
    public Note updateNote(string authenticationToken, Note note) { throw new NotImplementedException(); }
    public int deleteNote(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public int expungeNote(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public int expungeNotes(string authenticationToken, List<string> noteGuids) { throw new NotImplementedException(); }
    public Note copyNote(string authenticationToken, string noteGuid, string toNotebookGuid) { throw new NotImplementedException(); }
    public List<NoteVersionId> listNoteVersions(string authenticationToken, string noteGuid) { throw new NotImplementedException(); }
    public Note getNoteVersion(string authenticationToken, string noteGuid, int updateSequenceNum, bool withResourcesData, bool withResourcesRecognition, bool withResourcesAlternateData) { throw new NotImplementedException(); }
    public LazyMap getResourceApplicationData(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public string getResourceApplicationDataEntry(string authenticationToken, string guid, string key) { throw new NotImplementedException(); }
    public int setResourceApplicationDataEntry(string authenticationToken, string guid, string key, string value) { throw new NotImplementedException(); }
    public int unsetResourceApplicationDataEntry(string authenticationToken, string guid, string key) { throw new NotImplementedException(); }
    public int updateResource(string authenticationToken, Resource resource) { throw new NotImplementedException(); }
    public byte[] getResourceData(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public Resource getResourceByHash(string authenticationToken, string noteGuid, byte[] contentHash, bool withData, bool withRecognition, bool withAlternateData) { throw new NotImplementedException(); }
    public byte[] getResourceRecognition(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public byte[] getResourceAlternateData(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public ResourceAttributes getResourceAttributes(string authenticationToken, string guid) { throw new NotImplementedException(); }
    public Notebook getPublicNotebook(int userId, string publicUri) { throw new NotImplementedException(); }
    public SharedNotebook createSharedNotebook(string authenticationToken, SharedNotebook sharedNotebook) { throw new NotImplementedException(); }
    public int updateSharedNotebook(string authenticationToken, SharedNotebook sharedNotebook) { throw new NotImplementedException(); }
    public int setSharedNotebookRecipientSettings(string authenticationToken, long sharedNotebookId, SharedNotebookRecipientSettings recipientSettings) { throw new NotImplementedException(); }
    public int sendMessageToSharedNotebookMembers(string authenticationToken, string notebookGuid, string messageText, List<string> recipients) { throw new NotImplementedException(); }
    public List<SharedNotebook> listSharedNotebooks(string authenticationToken) { throw new NotImplementedException(); }
    public int expungeSharedNotebooks(string authenticationToken, List<long> sharedNotebookIds) { throw new NotImplementedException(); }
    public LinkedNotebook createLinkedNotebook(string authenticationToken, LinkedNotebook linkedNotebook) { throw new NotImplementedException(); }
    public int updateLinkedNotebook(string authenticationToken, LinkedNotebook linkedNotebook) { throw new NotImplementedException(); }
  }

  /// <summary>
  /// The processor dispatches on the name in the header, not on the argument struct that follows,
  /// which lets a test write any struct under any name.
  /// </summary>
  static void Send(TProtocol client, string name, int seqid, Action<TProtocol> writeArgs)
  {
    client.WriteMessageBegin(new TMessage(name, TMessageType.Call, seqid));
    writeArgs(client);
    client.WriteMessageEnd();
  }

  /// <summary>Writes the requests, lets the processor serve them all from one stream, and returns a reader of the replies.</summary>
  static TProtocol Serve(NoteStore.Iface handler, Action<TProtocol> writeRequests)
  {
    // The client transport has no input stream and only writes, so it fills the requests stream.
    MemoryStream requests = new MemoryStream(), replies = new MemoryStream();
    writeRequests(new TBinaryProtocol(new TStreamTransport(null, requests)));
    // Rewinds so the server reads the requests from the start.
    requests.Position = 0;
    // One protocol serves as both input and output: it reads requests and writes replies.
    TProtocol server = new TBinaryProtocol(new TStreamTransport(requests, replies));
    // Each Process call consumes one message, and the loop runs until the request stream is
    // drained; every call must return true.
    NoteStore.Processor processor = new NoteStore.Processor(handler);
    while (requests.Position < requests.Length) Assert.True(processor.Process(server, server));
    // Rewinds so the replies can be read from the first header, through a transport with no
    // output.
    replies.Position = 0;
    return new TBinaryProtocol(new TStreamTransport(replies, null));
  }

  /// <summary>
  /// Reads only the header, so the caller must read the matching result body before the next
  /// AssertHeader.
  /// </summary>
  static void AssertHeader(TProtocol reader, string name, TMessageType type, int seqid)
  {
    TMessage msg = reader.ReadMessageBegin();
    Assert.Equal(name, msg.Name);
    Assert.Equal(type, msg.Type);
    Assert.Equal(seqid, msg.SeqID);
  }

  [Fact]
  public void CreateNoteThenGetMissingResource_RepliesCarryTheStoredNoteAndTheNotFoundError()
  {
    byte[] body = Encoding.UTF8.GetBytes("page image");
    // Filling both the key set and the map checks that a nested set and a nested map survive the
    // round trip.
    LazyMap appData = new LazyMap { KeysOnly = new THashSet<string> { "pen" }, FullMap = new Dictionary<string, string> { { "pen", "blue" } } };
    Note note = new Note { Title = "Book 1", Content = "<en-note/>", Resources = new List<Resource> {
      new Resource { Guid = "r1", Mime = "image/png", Data = new Data { Body = body, Size = body.Length },
        Attributes = new ResourceAttributes { FileName = "p1.png", ApplicationData = appData } } } };
    MemoryNoteStore store = new MemoryNoteStore();

    TProtocol reader = Serve(store, client => {
      // Sequence ids 7 and 8 come back unchanged in the reply headers.
      Send(client, "createNote", 7, p => new NoteStore.createNote_args { AuthenticationToken = "token", Note = note }.Write(p));
      Send(client, "getResource", 8, p => new NoteStore.getResource_args { AuthenticationToken = "token", Guid = "nope", WithData = true }.Write(p));
    });

    AssertHeader(reader, "createNote", TMessageType.Reply, 7);
    NoteStore.createNote_result created = new NoteStore.createNote_result();
    created.Read(reader);
    Assert.Null(created.UserException);
    // Exactly one note is stored, under the guid that the reply carries.
    Assert.Equal(store.Notes.Keys, new[] { created.Success.Guid });
    Assert.Equal("Book 1", created.Success.Title);
    Assert.Equal(1, created.Success.UpdateSequenceNum);
    Resource resource = Assert.Single(created.Success.Resources);
    // NoteGuid was set by the handler after the request was read, so this proves the reply is
    // serialized from the mutated note.
    Assert.Equal(created.Success.Guid, resource.NoteGuid);
    Assert.Equal(body, resource.Data.Body);
    Assert.Equal("p1.png", resource.Attributes.FileName);
    Assert.Equal(new[] { "pen" }, resource.Attributes.ApplicationData.KeysOnly);
    Assert.Equal("blue", resource.Attributes.ApplicationData.FullMap["pen"]);

    AssertHeader(reader, "getResource", TMessageType.Reply, 8);
    NoteStore.getResource_result missing = new NoteStore.getResource_result();
    missing.Read(reader);
    // The handler threw, so Success stays null and the declared not-found field carries the
    // identifier and the key.
    Assert.Null(missing.Success);
    Assert.Equal("nope", missing.NotFoundException.Key);
    Assert.Equal("Resource.guid", missing.NotFoundException.Identifier);
  }

  [Fact]
  public void UnknownCall_IsAnsweredWithAnApplicationErrorAndTheNextCallIsStillServed()
  {
    MemoryNoteStore store = new MemoryNoteStore();
    store.Resources["r1"] = new Resource { Guid = "r1", Mime = "image/png" };

    TProtocol reader = Serve(store, client => {
      // The processor has no handler for this name, so it skips the createNote body written here
      // and answers with an Exception message.
      Send(client, "listNotebooks", 1, p => new NoteStore.createNote_args { AuthenticationToken = "token", Note = new Note { Title = "x" } }.Write(p));
      Send(client, "getResource", 2, p => new NoteStore.getResource_args { AuthenticationToken = "token", Guid = "r1" }.Write(p));
    });

    AssertHeader(reader, "listNotebooks", TMessageType.Exception, 1);
    // The body of an Exception message is a TApplicationException, read with its static Read.
    TApplicationException error = TApplicationException.Read(reader);
    Assert.Equal(TApplicationException.ExceptionType.UnknownMethod, error.Type);
    // Skipping the unknown call's body left the stream at the next request, which is then served
    // normally.
    AssertHeader(reader, "getResource", TMessageType.Reply, 2);
    NoteStore.getResource_result found = new NoteStore.getResource_result();
    found.Read(reader);
    Assert.Equal("image/png", found.Success.Mime);
  }

  [Fact]
  public void UndeclaredErrorOfACall_LeavesTheProcessorWithNoReplyWritten()
  {
    // The streams are built by hand because Serve asserts that Process returns true, which cannot
    // hold when Process throws.
    MemoryStream requests = new MemoryStream(), replies = new MemoryStream();
    Send(new TBinaryProtocol(new TStreamTransport(null, requests)), "expungeInactiveNotes", 3, p => new NoteStore.expungeInactiveNotes_args { AuthenticationToken = "token" }.Write(p));
    requests.Position = 0;
    TProtocol server = new TBinaryProtocol(new TStreamTransport(requests, replies));

    // The handler's exception propagates out of Process.
    Assert.Throws<EDAMNotFoundException>(() => new NoteStore.Processor(new MemoryNoteStore()).Process(server, server));
    // Not even a reply header is written.
    Assert.Equal(0, replies.Length);
  }
}
