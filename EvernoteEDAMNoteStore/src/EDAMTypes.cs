// Evernote EDAM structs and errors that the NoteStore calls carry, with only the fields that these calls need.
// Note.Attributes and EDAMSystemException.RateLimitDuration are not carried by these calls: the program reads them
// through the Evernote SDK stand-in (stubs/EvernoteSDK), which builds its notes and errors from these types.
using System;
using System.Collections.Generic;
using Thrift;
using Thrift.Collections;
using Thrift.Protocol;
using Evernote.EDAM.Type;

namespace Evernote.EDAM.Type
{
  public partial class Note {
    /// <summary>
    /// Guid, Title, Content and NotebookGuid stay null until their field arrives, and Write skips
    /// null strings. A Note built in code with only Title set therefore goes out as the single
    /// field 2 followed by Stop.
    /// </summary>
    public string Guid { get; set; }
    public string Title { get; set; }
    public string Content { get; set; }
    /// <summary>
    /// Nullable so an absent field 4 differs from a zero one: Read assigns it only for an I32 field
    /// with ID 4, and Write emits it only when HasValue is true.
    /// </summary>
    public int? UpdateSequenceNum { get; set; }
    public string NotebookGuid { get; set; }
    /// <summary>
    /// Null means field 6 never arrived; an empty list means it arrived with count 0. Write keeps
    /// the difference: null writes nothing, an empty list writes a list header with count 0.
    /// </summary>
    public List<Resource> Resources { get; set; }
    public NoteAttributes Attributes { get; set; }

    /// <summary>
    /// Loops over fields in any order until the Stop marker and dispatches on the field ID. Read
    /// only assigns, so properties whose field is absent keep their previous values; reading into a
    /// freshly constructed Note is what gives null for them. A field that appears twice ends with
    /// the later value.
    /// </summary>
    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        // Stop ends the struct. Breaking here skips ReadFieldEnd, which is only paired with real
        // fields, and goes straight to ReadStructEnd.
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            // Both the ID and the wire type must match. A field 1 sent with any type other than
            // String is skipped whole and Guid stays unchanged, so the wrong decoder is never
            // applied to its bytes.
            if (field.Type == TType.String) Guid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) Title = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 3:
            if (field.Type == TType.String) Content = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 4:
            if (field.Type == TType.I32) UpdateSequenceNum = iprot.ReadI32();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 5:
            if (field.Type == TType.String) NotebookGuid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 6:
            if (field.Type == TType.List) {
              // A fresh list for each occurrence, so a repeated field 6 replaces the earlier
              // resources instead of appending to them.
              Resources = new List<Resource>();
              TList _list = iprot.ReadListBegin();
              // Reads exactly _list.Count elements, each a nested Resource decoded by
              // Resource.Read from the same protocol. A count of 0 leaves an empty, non-null list.
              for (int _i = 0; _i < _list.Count; ++_i) {
                Resource _elem = new Resource();
                _elem.Read(iprot);
                Resources.Add(_elem);
              }
              iprot.ReadListEnd();
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          // IDs this struct does not know are skipped by wire type. A sender with more fields than
          // these still decodes, and the extra data is dropped.
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        // Runs for matched, mistyped and unknown fields alike, so every ReadFieldBegin that
        // returned a real field gets its matching end call.
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    /// <summary>
    /// Writes fields in ascending ID order, each only when it is set. Read does not depend on this
    /// order, and no field here is written unconditionally.
    /// </summary>
    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("Note"));
      // Each guarded block is a full field frame of begin, value and end. Adding a field means a
      // new frame with its own unused ID, plus a matching case in Read.
      if (Guid != null) {
        oprot.WriteFieldBegin(new TField("guid", TType.String, 1));
        oprot.WriteString(Guid);
        oprot.WriteFieldEnd();
      }
      if (Title != null) {
        oprot.WriteFieldBegin(new TField("title", TType.String, 2));
        oprot.WriteString(Title);
        oprot.WriteFieldEnd();
      }
      if (Content != null) {
        oprot.WriteFieldBegin(new TField("content", TType.String, 3));
        oprot.WriteString(Content);
        oprot.WriteFieldEnd();
      }
      if (UpdateSequenceNum.HasValue) {
        oprot.WriteFieldBegin(new TField("updateSequenceNum", TType.I32, 4));
        oprot.WriteI32(UpdateSequenceNum.Value);
        oprot.WriteFieldEnd();
      }
      if (NotebookGuid != null) {
        oprot.WriteFieldBegin(new TField("notebookGuid", TType.String, 5));
        oprot.WriteString(NotebookGuid);
        oprot.WriteFieldEnd();
      }
      if (Resources != null) {
        oprot.WriteFieldBegin(new TField("resources", TType.List, 6));
        // The header gives the element type Struct and Resources.Count, and one Resource.Write per
        // element follows. The count is taken before the loop, so the list must not change while
        // it is being written.
        oprot.WriteListBegin(new TList(TType.Struct, Resources.Count));
        foreach (Resource _iter in Resources) {
          _iter.Write(oprot);
        }
        oprot.WriteListEnd();
        oprot.WriteFieldEnd();
      }
      // The Stop marker ends the reader's field loop; without it the reader would treat the
      // following bytes as another field header.
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class NoteAttributes {
    public string SourceApplication { get; set; }
    public string Source { get; set; }
  }

  public partial class Data {
    /// <summary>
    /// BodyHash and Body are raw bytes. Size is a separate I32 field and is not computed from Body
    /// here, so a Data built in code carries whatever Size was assigned.
    /// </summary>
    public byte[] BodyHash { get; set; }
    public int? Size { get; set; }
    public byte[] Body { get; set; }

    /// <summary>
    /// Same loop as Note.Read. A Data read with no fields leaves all three properties null.
    /// </summary>
    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            // Thrift carries binary under the String type tag, so the check is TType.String while
            // ReadBinary decodes the payload as bytes.
            if (field.Type == TType.String) BodyHash = iprot.ReadBinary();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.I32) Size = iprot.ReadI32();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 3:
            if (field.Type == TType.String) Body = iprot.ReadBinary();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    /// <summary>
    /// Binary fields are written with WriteBinary under the String type, matching the ReadBinary
    /// calls in Read.
    /// </summary>
    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("Data"));
      if (BodyHash != null) {
        oprot.WriteFieldBegin(new TField("bodyHash", TType.String, 1));
        oprot.WriteBinary(BodyHash);
        oprot.WriteFieldEnd();
      }
      if (Size.HasValue) {
        oprot.WriteFieldBegin(new TField("size", TType.I32, 2));
        oprot.WriteI32(Size.Value);
        oprot.WriteFieldEnd();
      }
      if (Body != null) {
        oprot.WriteFieldBegin(new TField("body", TType.String, 3));
        oprot.WriteBinary(Body);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class Resource {
    public string Guid { get; set; }
    public string NoteGuid { get; set; }
    /// <summary>
    /// Data, Recognition and AlternateData all use the Data struct, under IDs 3, 6 and 8, so one
    /// Data.Read/Data.Write pair serves all three.
    /// </summary>
    public Data Data { get; set; }
    public string Mime { get; set; }
    public int? UpdateSequenceNum { get; set; }
    public Data Recognition { get; set; }
    public ResourceAttributes Attributes { get; set; }
    public Data AlternateData { get; set; }

    /// <summary>
    /// Three of the eight fields are nested Data structs and one is a ResourceAttributes. Each is
    /// decoded by creating the object and letting its own Read consume the nested struct from the
    /// same protocol.
    /// </summary>
    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.String) Guid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) NoteGuid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 3:
            if (field.Type == TType.Struct) {
              // The property is replaced only after the type check passes, so a field 3 with the
              // wrong type leaves Data as it was.
              Data = new Data();
              Data.Read(iprot);
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          case 4:
            if (field.Type == TType.String) Mime = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 5:
            if (field.Type == TType.I32) UpdateSequenceNum = iprot.ReadI32();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 6:
            if (field.Type == TType.Struct) {
              Recognition = new Data();
              Recognition.Read(iprot);
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          case 7:
            if (field.Type == TType.Struct) {
              Attributes = new ResourceAttributes();
              Attributes.Read(iprot);
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          case 8:
            if (field.Type == TType.Struct) {
              AlternateData = new Data();
              AlternateData.Read(iprot);
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    /// <summary>
    /// Each nested struct writes its own begin, fields, Stop and end between this struct's
    /// WriteFieldBegin and WriteFieldEnd for that field.
    /// </summary>
    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("Resource"));
      if (Guid != null) {
        oprot.WriteFieldBegin(new TField("guid", TType.String, 1));
        oprot.WriteString(Guid);
        oprot.WriteFieldEnd();
      }
      if (NoteGuid != null) {
        oprot.WriteFieldBegin(new TField("noteGuid", TType.String, 2));
        oprot.WriteString(NoteGuid);
        oprot.WriteFieldEnd();
      }
      // Null nested structs are omitted entirely. A non-null Data with no fields set is still
      // written as an empty struct holding only Stop.
      if (Data != null) {
        oprot.WriteFieldBegin(new TField("data", TType.Struct, 3));
        Data.Write(oprot);
        oprot.WriteFieldEnd();
      }
      if (Mime != null) {
        oprot.WriteFieldBegin(new TField("mime", TType.String, 4));
        oprot.WriteString(Mime);
        oprot.WriteFieldEnd();
      }
      if (UpdateSequenceNum.HasValue) {
        oprot.WriteFieldBegin(new TField("updateSequenceNum", TType.I32, 5));
        oprot.WriteI32(UpdateSequenceNum.Value);
        oprot.WriteFieldEnd();
      }
      if (Recognition != null) {
        oprot.WriteFieldBegin(new TField("recognition", TType.Struct, 6));
        Recognition.Write(oprot);
        oprot.WriteFieldEnd();
      }
      if (Attributes != null) {
        oprot.WriteFieldBegin(new TField("attributes", TType.Struct, 7));
        Attributes.Write(oprot);
        oprot.WriteFieldEnd();
      }
      if (AlternateData != null) {
        oprot.WriteFieldBegin(new TField("alternateData", TType.Struct, 8));
        AlternateData.Write(oprot);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class ResourceAttributes {
    /// <summary>
    /// The file name string is field 1; null when it was not sent.
    /// </summary>
    public string FileName { get; set; }
    /// <summary>
    /// Field 2, the only nested struct in ResourceAttributes; it is decoded and encoded through
    /// LazyMap.Read and LazyMap.Write.
    /// </summary>
    public LazyMap ApplicationData { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.String) FileName = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.Struct) {
              // A new LazyMap is created each time field 2 arrives, so a repeat replaces the
              // earlier one.
              ApplicationData = new LazyMap();
              ApplicationData.Read(iprot);
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("ResourceAttributes"));
      if (FileName != null) {
        oprot.WriteFieldBegin(new TField("fileName", TType.String, 1));
        oprot.WriteString(FileName);
        oprot.WriteFieldEnd();
      }
      if (ApplicationData != null) {
        oprot.WriteFieldBegin(new TField("applicationData", TType.Struct, 2));
        ApplicationData.Write(oprot);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class LazyMap {
    /// <summary>
    /// Field 1 holds only key names and field 2 holds key-value pairs. Either, both or neither may
    /// be present, and Read and Write treat them independently.
    /// </summary>
    public THashSet<string> KeysOnly { get; set; }
    public Dictionary<string, string> FullMap { get; set; }

    /// <summary>
    /// A LazyMap with neither field present reads back with both KeysOnly and FullMap null.
    /// </summary>
    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.Set) {
              // A new set for each occurrence; its Count elements are read as plain strings and
              // added one by one.
              KeysOnly = new THashSet<string>();
              TSet _set = iprot.ReadSetBegin();
              for (int _i = 0; _i < _set.Count; ++_i) {
                string _elem = iprot.ReadString();
                KeysOnly.Add(_elem);
              }
              iprot.ReadSetEnd();
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          case 2:
            if (field.Type == TType.Map) {
              FullMap = new Dictionary<string, string>();
              TMap _map = iprot.ReadMapBegin();
              for (int _i = 0; _i < _map.Count; ++_i) {
                string _key = iprot.ReadString();
                string _val = iprot.ReadString();
                // Indexer assignment instead of Add, so a key repeated inside one map keeps its
                // last value rather than throwing. For pairs a=1, b=2, a=3 the result is a=3, b=2.
                FullMap[_key] = _val;
              }
              iprot.ReadMapEnd();
            } else {
              TProtocolUtil.Skip(iprot, field.Type);
            }
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    /// <summary>
    /// Field 1 is written as a String-typed set and field 2 as a String-to-String map, each only
    /// when not null.
    /// </summary>
    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("LazyMap"));
      if (KeysOnly != null) {
        oprot.WriteFieldBegin(new TField("keysOnly", TType.Set, 1));
        oprot.WriteSetBegin(new TSet(TType.String, KeysOnly.Count));
        foreach (string _iter in KeysOnly) {
          oprot.WriteString(_iter);
        }
        oprot.WriteSetEnd();
        oprot.WriteFieldEnd();
      }
      if (FullMap != null) {
        oprot.WriteFieldBegin(new TField("fullMap", TType.Map, 2));
        // The map header declares String keys and String values and FullMap.Count pairs; each pair
        // is then written as key followed by value.
        oprot.WriteMapBegin(new TMap(TType.String, TType.String, FullMap.Count));
        foreach (KeyValuePair<string, string> _iter in FullMap) {
          oprot.WriteString(_iter.Key);
          oprot.WriteString(_iter.Value);
        }
        oprot.WriteMapEnd();
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class Notebook {
    /// <summary>
    /// Only the GUID (field 1) and name (field 2). Other notebook data a sender includes is skipped
    /// by the default branch.
    /// </summary>
    public string Guid { get; set; }
    public string Name { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.String) Guid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) Name = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("Notebook"));
      if (Guid != null) {
        oprot.WriteFieldBegin(new TField("guid", TType.String, 1));
        oprot.WriteString(Guid);
        oprot.WriteFieldEnd();
      }
      if (Name != null) {
        oprot.WriteFieldBegin(new TField("name", TType.String, 2));
        oprot.WriteString(Name);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class SharedNotebook {
    /// <summary>
    /// Id is 64-bit, so Read accepts field 1 only when it is tagged I64. A field 1 tagged I32 is
    /// skipped, not widened.
    /// </summary>
    public long? Id { get; set; }
    public string NotebookGuid { get; set; }
    public string Email { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            // A hit assigns the long into the nullable Id, so HasValue becomes true even when the
            // value read is 0.
            if (field.Type == TType.I64) Id = iprot.ReadI64();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) NotebookGuid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 3:
            if (field.Type == TType.String) Email = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("SharedNotebook"));
      if (Id.HasValue) {
        oprot.WriteFieldBegin(new TField("id", TType.I64, 1));
        oprot.WriteI64(Id.Value);
        oprot.WriteFieldEnd();
      }
      if (NotebookGuid != null) {
        oprot.WriteFieldBegin(new TField("notebookGuid", TType.String, 2));
        oprot.WriteString(NotebookGuid);
        oprot.WriteFieldEnd();
      }
      if (Email != null) {
        oprot.WriteFieldBegin(new TField("email", TType.String, 3));
        oprot.WriteString(Email);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class LinkedNotebook {
    /// <summary>
    /// Guid, ShareName and Username are strings under IDs 1, 2 and 3. All three are optional and
    /// written only when not null.
    /// </summary>
    public string Guid { get; set; }
    public string ShareName { get; set; }
    public string Username { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.String) Guid = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) ShareName = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 3:
            if (field.Type == TType.String) Username = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("LinkedNotebook"));
      if (Guid != null) {
        oprot.WriteFieldBegin(new TField("guid", TType.String, 1));
        oprot.WriteString(Guid);
        oprot.WriteFieldEnd();
      }
      if (ShareName != null) {
        oprot.WriteFieldBegin(new TField("shareName", TType.String, 2));
        oprot.WriteString(ShareName);
        oprot.WriteFieldEnd();
      }
      if (Username != null) {
        oprot.WriteFieldBegin(new TField("username", TType.String, 3));
        oprot.WriteString(Username);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }
}

namespace Evernote.EDAM.NoteStore
{
  public partial class NoteVersionId {
    public int? UpdateSequenceNum { get; set; }
    /// <summary>
    /// Updated is I64, like SharedNotebook.Id, while UpdateSequenceNum is I32 as it is in Note and
    /// Resource.
    /// </summary>
    public long? Updated { get; set; }
    public string Title { get; set; }

    /// <summary>
    /// Each field is read only under its own type tag, so an Updated sent as I32 is skipped and
    /// stays null.
    /// </summary>
    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.I32) UpdateSequenceNum = iprot.ReadI32();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.I64) Updated = iprot.ReadI64();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 3:
            if (field.Type == TType.String) Title = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("NoteVersionId"));
      if (UpdateSequenceNum.HasValue) {
        oprot.WriteFieldBegin(new TField("updateSequenceNum", TType.I32, 1));
        oprot.WriteI32(UpdateSequenceNum.Value);
        oprot.WriteFieldEnd();
      }
      if (Updated.HasValue) {
        oprot.WriteFieldBegin(new TField("updated", TType.I64, 2));
        oprot.WriteI64(Updated.Value);
        oprot.WriteFieldEnd();
      }
      if (Title != null) {
        oprot.WriteFieldBegin(new TField("title", TType.String, 3));
        oprot.WriteString(Title);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class SharedNotebookRecipientSettings {
    /// <summary>
    /// Nullable bools have three states: null, true and false. Write emits a field for true and for
    /// false but not for null, so false is sent explicitly.
    /// </summary>
    public bool? ReminderNotifyEmail { get; set; }
    public bool? ReminderNotifyInApp { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            // ReadBool is used only when field 1 carries the Bool tag; any other type leaves
            // ReminderNotifyEmail null.
            if (field.Type == TType.Bool) ReminderNotifyEmail = iprot.ReadBool();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.Bool) ReminderNotifyInApp = iprot.ReadBool();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("SharedNotebookRecipientSettings"));
      // HasValue, not the bool itself, decides the write, so a false value still produces field 1.
      if (ReminderNotifyEmail.HasValue) {
        oprot.WriteFieldBegin(new TField("reminderNotifyEmail", TType.Bool, 1));
        oprot.WriteBool(ReminderNotifyEmail.Value);
        oprot.WriteFieldEnd();
      }
      if (ReminderNotifyInApp.HasValue) {
        oprot.WriteFieldBegin(new TField("reminderNotifyInApp", TType.Bool, 2));
        oprot.WriteBool(ReminderNotifyInApp.Value);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }
}

namespace Evernote.EDAM.Error
{
  public partial class EDAMUserException : TException {
    /// <summary>
    /// Both fields are optional, so an exception read with no fields has null ErrorCode and
    /// Parameter.
    /// </summary>
    public int? ErrorCode { get; set; }
    public string Parameter { get; set; }

    /// <summary>
    /// Fills an exception object that already exists; the result structs create it and then call
    /// this. Read only decodes and never throws the exception.
    /// </summary>
    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.I32) ErrorCode = iprot.ReadI32();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) Parameter = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("EDAMUserException"));
      if (ErrorCode.HasValue) {
        oprot.WriteFieldBegin(new TField("errorCode", TType.I32, 1));
        oprot.WriteI32(ErrorCode.Value);
        oprot.WriteFieldEnd();
      }
      if (Parameter != null) {
        oprot.WriteFieldBegin(new TField("parameter", TType.String, 2));
        oprot.WriteString(Parameter);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class EDAMSystemException : TException {
    public int? ErrorCode { get; set; }
    /// <summary>
    /// The new modifier hides Exception.Message. Code that holds this object as a TException or
    /// Exception reads the base property, not the text decoded from field 2.
    /// </summary>
    public new string Message { get; set; }

    /// <summary>Seconds to wait before the next call, when ErrorCode is RATE_LIMIT_REACHED.</summary>
    public int? RateLimitDuration { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.I32) ErrorCode = iprot.ReadI32();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) Message = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("EDAMSystemException"));
      if (ErrorCode.HasValue) {
        oprot.WriteFieldBegin(new TField("errorCode", TType.I32, 1));
        oprot.WriteI32(ErrorCode.Value);
        oprot.WriteFieldEnd();
      }
      if (Message != null) {
        oprot.WriteFieldBegin(new TField("message", TType.String, 2));
        oprot.WriteString(Message);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }

  public partial class EDAMNotFoundException : TException {
    /// <summary>
    /// Identifier (field 1) and Key (field 2) are both optional strings and follow the same
    /// null-skip rule as the other structs.
    /// </summary>
    public string Identifier { get; set; }
    public string Key { get; set; }

    public void Read(TProtocol iprot)
    {
      iprot.ReadStructBegin();
      while (true) {
        TField field = iprot.ReadFieldBegin();
        if (field.Type == TType.Stop) break;
        switch (field.ID) {
          case 1:
            if (field.Type == TType.String) Identifier = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          case 2:
            if (field.Type == TType.String) Key = iprot.ReadString();
            else TProtocolUtil.Skip(iprot, field.Type);
            break;
          default:
            TProtocolUtil.Skip(iprot, field.Type);
            break;
        }
        iprot.ReadFieldEnd();
      }
      iprot.ReadStructEnd();
    }

    public void Write(TProtocol oprot)
    {
      oprot.WriteStructBegin(new TStruct("EDAMNotFoundException"));
      if (Identifier != null) {
        oprot.WriteFieldBegin(new TField("identifier", TType.String, 1));
        oprot.WriteString(Identifier);
        oprot.WriteFieldEnd();
      }
      if (Key != null) {
        oprot.WriteFieldBegin(new TField("key", TType.String, 2));
        oprot.WriteString(Key);
        oprot.WriteFieldEnd();
      }
      oprot.WriteFieldStop();
      oprot.WriteStructEnd();
    }
  }
}
