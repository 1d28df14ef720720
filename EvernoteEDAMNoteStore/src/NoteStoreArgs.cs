// The argument and result structs of the NoteStore calls: one pair for each call that the Processor serves.
using System;
using System.Collections.Generic;
using Thrift;
using Thrift.Collections;
using Thrift.Protocol;
using Evernote.EDAM.Error;
using Evernote.EDAM.Type;

namespace Evernote.EDAM.NoteStore
{
  public partial class NoteStore {
    public partial class createNote_args {
      /// <summary>
      /// The token is a string at ID 1. Write drops it when it is null, so the args still encode
      /// without one.
      /// </summary>
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// The whole Note travels nested as field 2 and is encoded by Note.Write, so every Note field
      /// that is set goes with it, including its Resources list.
      /// </summary>
      public Note Note { get; set; }

      /// <summary>
      /// Decodes the arguments: field 1 as a string, and field 2 by constructing a Note and letting
      /// Note.Read consume the nested struct. Other IDs, and known IDs with the wrong type, are
      /// skipped.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              // A token sent with a non-String type is skipped, so AuthenticationToken stays null
              // instead of failing the decode.
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                Note = new Note();
                Note.Read(iprot);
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
      /// The name given to WriteStructBegin is createNote_args; the fields follow in ID order,
      /// ending with the Stop marker.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("createNote_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Note != null) {
          oprot.WriteFieldBegin(new TField("note", TType.Struct, 2));
          Note.Write(oprot);
          oprot.WriteFieldEnd();
        }
        // Stop is written even when both fields are null, giving an empty but well-formed struct
        // that reads back with both properties null.
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class createNote_result {
      /// <summary>
      /// Success sits at ID 0 and the three exceptions at IDs 1 to 3. Read and Write handle the
      /// four fields independently; at most one is expected, but nothing here enforces that.
      /// </summary>
      public Note Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// ID 0 is decoded as a Note. IDs 1, 2 and 3 create EDAMUserException, EDAMSystemException
      /// and EDAMNotFoundException objects and fill them through their own Read methods.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            // The success slot is separate from the exception slots. A reader tells a returned
            // Note from a reported error by which property ends up non-null.
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Note();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
      /// Success is written before the exceptions, and every non-null property is written. If both
      /// Success and an exception are set, both go on the wire.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("createNote_result"));
        // A null Success writes nothing at ID 0, so a reply carrying only an exception decodes
        // with Success null.
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateNote_args {
      /// <summary>
      /// Same fields and IDs as createNote_args; only the struct name written differs.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public Note Note { get; set; }

      /// <summary>
      /// A Note field arriving as anything other than Struct is skipped, leaving Note null; it is
      /// never read partially.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                Note = new Note();
                Note.Read(iprot);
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
      /// Writes the token at ID 1 and the nested Note at ID 2, each only when it is not null.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("updateNote_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Note != null) {
          oprot.WriteFieldBegin(new TField("note", TType.Struct, 2));
          Note.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateNote_result {
      /// <summary>
      /// Same layout as createNote_result: a Note at ID 0 and the user, system and not-found
      /// exceptions at IDs 1, 2 and 3.
      /// </summary>
      public Note Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// For a reply holding only field 2, SystemException is created and filled while Success,
      /// UserException and NotFoundException stay null.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Note();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
      /// Write emits exactly the non-null properties in ID order, then Stop.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("updateNote_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class deleteNote_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// The note's GUID as a plain string at ID 2, not a nested struct.
      /// </summary>
      public string Guid { get; set; }

      /// <summary>
      /// Two string fields. Each is accepted only under the String tag, and anything else is
      /// skipped by type.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
      /// Both fields are optional on the wire; a null Guid produces a struct carrying only the
      /// token.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("deleteNote_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class deleteNote_result {
      /// <summary>
      /// Success is a nullable int, not a struct. ID 0 must carry I32, and HasValue, not a null
      /// check on an object, decides whether Write emits it.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              // A value read here sets HasValue, so a returned 0 still counts as present and is
              // written back out.
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("deleteNote_result"));
        // Zero and negative values are written like any other, because only HasValue is tested.
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeNote_args {
      /// <summary>
      /// Same fields and IDs as deleteNote_args: token at 1 and GUID at 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
      /// Field IDs and types match deleteNote_args; only the struct name written here differs.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("expungeNote_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeNote_result {
      /// <summary>
      /// Same shape as deleteNote_result: an int success at ID 0 and three exception slots.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// The exception slots are tested for the Struct tag; a non-struct value at IDs 1 to 3 is
      /// skipped and its property stays null.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("expungeNote_result"));
        // The I32 header at ID 0 matches the ReadI32 check in Read, so a written value reads back
        // into Success.
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeNotes_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// A list of plain strings rather than structs, so elements are read with ReadString directly
      /// and have no Read method of their own.
      /// </summary>
      public List<string> NoteGuids { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              // Field 2 is accepted only as a List. A single string sent under ID 2 is skipped and
              // leaves NoteGuids null.
              if (field.Type == TType.List) {
                NoteGuids = new List<string>();
                TList _list = iprot.ReadListBegin();
                // Reads exactly the Count declared in the header; for a header of 3 this makes
                // three ReadString calls before ReadListEnd.
                for (int _i = 0; _i < _list.Count; ++_i) {
                  string _elem = iprot.ReadString();
                  NoteGuids.Add(_elem);
                }
                iprot.ReadListEnd();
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
        oprot.WriteStructBegin(new TStruct("expungeNotes_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        // An empty list is written with count 0 and reads back as an empty list. Null omits field
        // 2, and the reader then leaves NoteGuids null.
        if (NoteGuids != null) {
          oprot.WriteFieldBegin(new TField("noteGuids", TType.List, 2));
          oprot.WriteListBegin(new TList(TType.String, NoteGuids.Count));
          foreach (string _iter in NoteGuids) {
            oprot.WriteString(_iter);
          }
          oprot.WriteListEnd();
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeNotes_result {
      /// <summary>
      /// An int success at ID 0 and the three exception slots, the same as the single-note expunge
      /// result.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// Decodes exactly like expungeNote_result; only the class and the struct name it writes
      /// differ.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("expungeNotes_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeInactiveNotes_args {
      /// <summary>
      /// Only the token. Any other ID in the incoming struct is skipped by the default branch.
      /// </summary>
      public string AuthenticationToken { get; set; }

      /// <summary>
      /// With no token field present, the loop sees Stop at once and AuthenticationToken stays
      /// null.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("expungeInactiveNotes_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeInactiveNotes_result {
      /// <summary>
      /// Three fields: Success at 0, UserException at 1 and SystemException at 2. There is no
      /// NotFoundException slot, so an ID 3 from the sender is skipped.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// Reuses IDs 1 and 2 for the user and system exceptions. Since ID 3 is absent here, decoding
      /// stops at those two exception types.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        // Writes at most three fields; there is no branch for a not-found error.
        oprot.WriteStructBegin(new TStruct("expungeInactiveNotes_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class copyNote_args {
      /// <summary>
      /// Three strings at IDs 1 to 3: the token, NoteGuid and ToNotebookGuid.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string NoteGuid { get; set; }
      public string ToNotebookGuid { get; set; }

      /// <summary>
      /// Each of the three string IDs has its own case. An ID above 3 falls to the default branch
      /// and is skipped.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) NoteGuid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              if (field.Type == TType.String) ToNotebookGuid = iprot.ReadString();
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
      /// All three fields are optional; any null one is simply absent from the written struct.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("copyNote_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (NoteGuid != null) {
          oprot.WriteFieldBegin(new TField("noteGuid", TType.String, 2));
          oprot.WriteString(NoteGuid);
          oprot.WriteFieldEnd();
        }
        if (ToNotebookGuid != null) {
          oprot.WriteFieldBegin(new TField("toNotebookGuid", TType.String, 3));
          oprot.WriteString(ToNotebookGuid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class copyNote_result {
      /// <summary>
      /// Success is a full Note, decoded through Note.Read like the create and update results.
      /// </summary>
      public Note Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// Same four-slot decoding as createNote_result, under the name copyNote_result.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Note();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
      /// Note.Write encodes the nested Note, including any Resources, inside the ID 0 field frame.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("copyNote_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class listNoteVersions_args {
      /// <summary>
      /// NoteGuid here is at ID 2, the same position deleteNote_args uses for its Guid, but under a
      /// different property name.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string NoteGuid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) NoteGuid = iprot.ReadString();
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
      /// The token and NoteGuid are written only when not null, in ID order.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("listNoteVersions_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (NoteGuid != null) {
          oprot.WriteFieldBegin(new TField("noteGuid", TType.String, 2));
          oprot.WriteString(NoteGuid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class listNoteVersions_result {
      /// <summary>
      /// Success is a list of NoteVersionId structs rather than a single struct, so ID 0 carries
      /// the List tag here.
      /// </summary>
      public List<NoteVersionId> Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              // The List tag is required at ID 0. A single struct sent there is skipped and
              // Success stays null.
              if (field.Type == TType.List) {
                Success = new List<NoteVersionId>();
                TList _list = iprot.ReadListBegin();
                // Each element is a new NoteVersionId filled by its own Read, so for a header
                // count of 2 two separate objects are added in order.
                for (int _i = 0; _i < _list.Count; ++_i) {
                  NoteVersionId _elem = new NoteVersionId();
                  _elem.Read(iprot);
                  Success.Add(_elem);
                }
                iprot.ReadListEnd();
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("listNoteVersions_result"));
        // The header declares Struct elements and Success.Count. An empty list still writes the
        // header with count 0, while null writes nothing.
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.List, 0));
          oprot.WriteListBegin(new TList(TType.Struct, Success.Count));
          foreach (NoteVersionId _iter in Success) {
            _iter.Write(oprot);
          }
          oprot.WriteListEnd();
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getNoteVersion_args {
      public string AuthenticationToken { get; set; }
      public string NoteGuid { get; set; }
      /// <summary>
      /// UpdateSequenceNum and the three flags are plain value types. Read leaves them at 0 and
      /// false when they are absent, and Write always sends them.
      /// </summary>
      public int UpdateSequenceNum { get; set; }
      public bool WithResourcesData { get; set; }
      public bool WithResourcesRecognition { get; set; }
      public bool WithResourcesAlternateData { get; set; }

      /// <summary>
      /// Fields 3 to 6 are assigned only under the matching I32 or Bool tag, so a mistyped flag
      /// keeps its default of false.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) NoteGuid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              // Read assigns the int directly; because the property is not nullable, an absent
              // field 3 cannot be told apart from one that carried 0.
              if (field.Type == TType.I32) UpdateSequenceNum = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 4:
              if (field.Type == TType.Bool) WithResourcesData = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 5:
              if (field.Type == TType.Bool) WithResourcesRecognition = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 6:
              if (field.Type == TType.Bool) WithResourcesAlternateData = iprot.ReadBool();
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
        oprot.WriteStructBegin(new TStruct("getNoteVersion_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (NoteGuid != null) {
          oprot.WriteFieldBegin(new TField("noteGuid", TType.String, 2));
          oprot.WriteString(NoteGuid);
          oprot.WriteFieldEnd();
        }
        // Written with no presence check, unlike the string fields above. A args object left at
        // its defaults sends UpdateSequenceNum 0 and three false flags.
        oprot.WriteFieldBegin(new TField("updateSequenceNum", TType.I32, 3));
        oprot.WriteI32(UpdateSequenceNum);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withResourcesData", TType.Bool, 4));
        oprot.WriteBool(WithResourcesData);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withResourcesRecognition", TType.Bool, 5));
        oprot.WriteBool(WithResourcesRecognition);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withResourcesAlternateData", TType.Bool, 6));
        oprot.WriteBool(WithResourcesAlternateData);
        oprot.WriteFieldEnd();
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getNoteVersion_result {
      /// <summary>
      /// One Note at ID 0 plus the usual three exception slots at IDs 1 to 3.
      /// </summary>
      public Note Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// Decodes the same way as the other Note-returning results; only the struct name differs.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Note();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getNoteVersion_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResource_args {
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }
      /// <summary>
      /// Four non-nullable bools at IDs 3 to 6, WithData through WithAlternateData, which Write
      /// always sends.
      /// </summary>
      public bool WithData { get; set; }
      public bool WithRecognition { get; set; }
      public bool WithAttributes { get; set; }
      public bool WithAlternateData { get; set; }

      /// <summary>
      /// The flags are ID 3 WithData, 4 WithRecognition, 5 WithAttributes and 6 WithAlternateData.
      /// A flag sent under the wrong ID is read into the wrong property without any check.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              if (field.Type == TType.Bool) WithData = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 4:
              if (field.Type == TType.Bool) WithRecognition = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 5:
              if (field.Type == TType.Bool) WithAttributes = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 6:
              if (field.Type == TType.Bool) WithAlternateData = iprot.ReadBool();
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
        oprot.WriteStructBegin(new TStruct("getResource_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        // The four bool fields are written unconditionally; only the token and Guid are guarded by
        // null checks.
        oprot.WriteFieldBegin(new TField("withData", TType.Bool, 3));
        oprot.WriteBool(WithData);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withRecognition", TType.Bool, 4));
        oprot.WriteBool(WithRecognition);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withAttributes", TType.Bool, 5));
        oprot.WriteBool(WithAttributes);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withAlternateData", TType.Bool, 6));
        oprot.WriteBool(WithAlternateData);
        oprot.WriteFieldEnd();
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResource_result {
      /// <summary>
      /// Success is a single Resource struct, decoded by Resource.Read with its nested Data and
      /// attribute structs.
      /// </summary>
      public Resource Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// ID 0 must be a Struct. The exceptions at IDs 1 to 3 follow the same order as the note
      /// calls.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Resource();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResource_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceApplicationData_args {
      /// <summary>
      /// Only the token and the resource GUID, at IDs 1 and 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("getResourceApplicationData_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceApplicationData_result {
      /// <summary>
      /// Success is a LazyMap, so a reply can carry only key names, full pairs, or both.
      /// </summary>
      public LazyMap Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              // The LazyMap is built and filled by LazyMap.Read, which handles its own set and map
              // fields.
              if (field.Type == TType.Struct) {
                Success = new LazyMap();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResourceApplicationData_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceApplicationDataEntry_args {
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }
      /// <summary>
      /// Key is a third string at ID 3, after the token and the resource GUID.
      /// </summary>
      public string Key { get; set; }

      /// <summary>
      /// Three string fields. A missing Key leaves it null, and the struct still decodes.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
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
        oprot.WriteStructBegin(new TStruct("getResourceApplicationDataEntry_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        if (Key != null) {
          oprot.WriteFieldBegin(new TField("key", TType.String, 3));
          oprot.WriteString(Key);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceApplicationDataEntry_result {
      /// <summary>
      /// Success is a plain string at ID 0, not a struct.
      /// </summary>
      public string Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              // The String tag is required at ID 0. An empty string read here is non-null and
              // differs from a missing result.
              if (field.Type == TType.String) Success = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResourceApplicationDataEntry_result"));
        // A null Success is omitted, while an empty string is written as a zero-length string
        // field.
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.String, 0));
          oprot.WriteString(Success);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class setResourceApplicationDataEntry_args {
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }
      public string Key { get; set; }
      /// <summary>
      /// Value is a fourth string at ID 4; Key and Value go as separate fields, not as a map entry.
      /// </summary>
      public string Value { get; set; }

      /// <summary>
      /// Four string fields at IDs 1 to 4. Each absent field leaves its property null.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              if (field.Type == TType.String) Key = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 4:
              if (field.Type == TType.String) Value = iprot.ReadString();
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
      /// Fields are written in ID order: token, Guid, Key, Value. A null Value drops field 4 but
      /// still writes the other three.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("setResourceApplicationDataEntry_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        if (Key != null) {
          oprot.WriteFieldBegin(new TField("key", TType.String, 3));
          oprot.WriteString(Key);
          oprot.WriteFieldEnd();
        }
        if (Value != null) {
          oprot.WriteFieldBegin(new TField("value", TType.String, 4));
          oprot.WriteString(Value);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class setResourceApplicationDataEntry_result {
      /// <summary>
      /// An int success at ID 0 and the three exception slots, like the other int-returning calls.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// HasValue on Success after Read tells whether ID 0 arrived with the I32 tag.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("setResourceApplicationDataEntry_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class unsetResourceApplicationDataEntry_args {
      /// <summary>
      /// Same three fields as getResourceApplicationDataEntry_args: token, Guid and Key at IDs 1 to
      /// 3.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }
      public string Key { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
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

      /// <summary>
      /// Writes the same field frames as the get-entry args, under its own struct name.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("unsetResourceApplicationDataEntry_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        if (Key != null) {
          oprot.WriteFieldBegin(new TField("key", TType.String, 3));
          oprot.WriteString(Key);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class unsetResourceApplicationDataEntry_result {
      /// <summary>
      /// Same int-plus-exceptions layout as setResourceApplicationDataEntry_result.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// IDs 1 to 3 map to the user, system and not-found exceptions, in that order.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("unsetResourceApplicationDataEntry_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateResource_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// The whole Resource travels nested at ID 2, so any Data, Recognition, Attributes or
      /// AlternateData set on it is written too.
      /// </summary>
      public Resource Resource { get; set; }

      /// <summary>
      /// Field 2 is decoded by Resource.Read into a newly created Resource.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                Resource = new Resource();
                Resource.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("updateResource_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        // Resource.Write writes only the Resource fields that are set, so unset nested parts do
        // not appear on the wire.
        if (Resource != null) {
          oprot.WriteFieldBegin(new TField("resource", TType.Struct, 2));
          Resource.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateResource_result {
      /// <summary>
      /// An int success at ID 0 and the three exception slots.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// Decodes the same way as the other int-returning results, under the name
      /// updateResource_result.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("updateResource_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceData_args {
      /// <summary>
      /// The token and the resource GUID, both strings, at IDs 1 and 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("getResourceData_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceData_result {
      /// <summary>
      /// Success is raw bytes, a byte array rather than a Data struct.
      /// </summary>
      public byte[] Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              // Binary travels under the String tag, so the check is TType.String while ReadBinary
              // returns the bytes.
              if (field.Type == TType.String) Success = iprot.ReadBinary();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResourceData_result"));
        // A null array is omitted; a zero-length array is written as an empty binary field and
        // reads back as an empty array.
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.String, 0));
          oprot.WriteBinary(Success);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceByHash_args {
      public string AuthenticationToken { get; set; }
      public string NoteGuid { get; set; }
      /// <summary>
      /// ContentHash is binary at ID 3, read with ReadBinary under the String tag like
      /// Data.BodyHash.
      /// </summary>
      public byte[] ContentHash { get; set; }
      public bool WithData { get; set; }
      public bool WithRecognition { get; set; }
      public bool WithAlternateData { get; set; }

      /// <summary>
      /// Three flags at IDs 4 to 6 with no WithAttributes, unlike getResource_args. A sender using
      /// getResource's numbering would put WithAttributes into WithAlternateData.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) NoteGuid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              // A ContentHash sent with any other type is skipped and stays null, while the flags
              // that follow are still read.
              if (field.Type == TType.String) ContentHash = iprot.ReadBinary();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 4:
              if (field.Type == TType.Bool) WithData = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 5:
              if (field.Type == TType.Bool) WithRecognition = iprot.ReadBool();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 6:
              if (field.Type == TType.Bool) WithAlternateData = iprot.ReadBool();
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
        oprot.WriteStructBegin(new TStruct("getResourceByHash_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (NoteGuid != null) {
          oprot.WriteFieldBegin(new TField("noteGuid", TType.String, 2));
          oprot.WriteString(NoteGuid);
          oprot.WriteFieldEnd();
        }
        // A null hash drops field 3, but the three flags below are still written.
        if (ContentHash != null) {
          oprot.WriteFieldBegin(new TField("contentHash", TType.String, 3));
          oprot.WriteBinary(ContentHash);
          oprot.WriteFieldEnd();
        }
        // The flags are written without presence checks, so an args object left at its defaults
        // sends all three as false.
        oprot.WriteFieldBegin(new TField("withData", TType.Bool, 4));
        oprot.WriteBool(WithData);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withRecognition", TType.Bool, 5));
        oprot.WriteBool(WithRecognition);
        oprot.WriteFieldEnd();
        oprot.WriteFieldBegin(new TField("withAlternateData", TType.Bool, 6));
        oprot.WriteBool(WithAlternateData);
        oprot.WriteFieldEnd();
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceByHash_result {
      /// <summary>
      /// Success is a Resource, decoded exactly as in getResource_result.
      /// </summary>
      public Resource Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// The same four-slot decoding as getResource_result, under the name
      /// getResourceByHash_result.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Resource();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResourceByHash_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceRecognition_args {
      /// <summary>
      /// Only the token and the resource GUID at IDs 1 and 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("getResourceRecognition_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceRecognition_result {
      /// <summary>
      /// Success is raw bytes under the String tag, like getResourceData_result.
      /// </summary>
      public byte[] Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// ID 0 is read with ReadBinary; the exception slots at 1 to 3 use the common order.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.String) Success = iprot.ReadBinary();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResourceRecognition_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.String, 0));
          oprot.WriteBinary(Success);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceAlternateData_args {
      /// <summary>
      /// The token and the resource GUID at IDs 1 and 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("getResourceAlternateData_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceAlternateData_result {
      /// <summary>
      /// Binary success under the String tag, the same shape as the other byte-returning results.
      /// </summary>
      public byte[] Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.String) Success = iprot.ReadBinary();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
      /// Writes Success with WriteBinary, then any non-null exceptions in ID order.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("getResourceAlternateData_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.String, 0));
          oprot.WriteBinary(Success);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceAttributes_args {
      /// <summary>
      /// The token and the resource GUID at IDs 1 and 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      public string Guid { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) Guid = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("getResourceAttributes_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (Guid != null) {
          oprot.WriteFieldBegin(new TField("guid", TType.String, 2));
          oprot.WriteString(Guid);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getResourceAttributes_result {
      /// <summary>
      /// Success is a ResourceAttributes struct, decoded by ResourceAttributes.Read with its nested
      /// LazyMap.
      /// </summary>
      public ResourceAttributes Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// ID 0 must be a Struct; the exceptions at IDs 1 to 3 follow the common order.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new ResourceAttributes();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getResourceAttributes_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 2));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 3));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getPublicNotebook_args {
      /// <summary>
      /// No token here: field 1 is UserId, a non-nullable int, and PublicUri is a string at ID 2.
      /// </summary>
      public int UserId { get; set; }
      public string PublicUri { get; set; }

      /// <summary>
      /// A UserId sent with a non-I32 tag is skipped and left at 0, the same as when it is missing.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.I32) UserId = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) PublicUri = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("getPublicNotebook_args"));
        // UserId is written every time, so an args object left at its defaults sends 0, while
        // PublicUri is sent only when not null.
        oprot.WriteFieldBegin(new TField("userId", TType.I32, 1));
        oprot.WriteI32(UserId);
        oprot.WriteFieldEnd();
        if (PublicUri != null) {
          oprot.WriteFieldBegin(new TField("publicUri", TType.String, 2));
          oprot.WriteString(PublicUri);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class getPublicNotebook_result {
      /// <summary>
      /// Two exception slots in a different order from most results: SystemException at ID 1 and
      /// NotFoundException at ID 2, with no UserException.
      /// </summary>
      public Notebook Success { get; set; }
      public EDAMSystemException SystemException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }

      /// <summary>
      /// IDs 1 and 2 here decode as system and not-found errors, not user and system as in the note
      /// calls. Copying a case block from another result means renumbering it.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new Notebook();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            // ID 1 here creates an EDAMSystemException, where most results in this file use ID 1
            // for EDAMUserException.
            case 1:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("getPublicNotebook_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        // Write uses the same shifted IDs as Read, so values written here read back into the same
        // properties.
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 1));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class createSharedNotebook_args {
      /// <summary>
      /// The token at ID 1 and a SharedNotebook struct at ID 2.
      /// </summary>
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// SharedNotebook.Write sends only its set fields, so a null Id leaves field 1 out of the
      /// nested struct.
      /// </summary>
      public SharedNotebook SharedNotebook { get; set; }

      /// <summary>
      /// Field 2 is decoded into a new SharedNotebook through its own Read.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SharedNotebook = new SharedNotebook();
                SharedNotebook.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("createSharedNotebook_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (SharedNotebook != null) {
          oprot.WriteFieldBegin(new TField("sharedNotebook", TType.Struct, 2));
          SharedNotebook.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class createSharedNotebook_result {
      /// <summary>
      /// The exception order differs from the note calls: NotFoundException is at ID 2 and
      /// SystemException at ID 3.
      /// </summary>
      public SharedNotebook Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// Case 2 creates EDAMNotFoundException and case 3 EDAMSystemException, the reverse of
      /// createNote_result. The IDs must match the sender's numbering, not the property order of
      /// another class.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new SharedNotebook();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            // ID 2 is the not-found slot in this class.
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
      /// Fields are written by ID: Success, UserException, NotFoundException, SystemException. This
      /// follows the shifted numbering, not the order used for notes.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("createSharedNotebook_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateSharedNotebook_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// The SharedNotebook travels nested at ID 2, the same as in createSharedNotebook_args.
      /// </summary>
      public SharedNotebook SharedNotebook { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                SharedNotebook = new SharedNotebook();
                SharedNotebook.Read(iprot);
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
      /// Writes the token and the nested SharedNotebook, each only when not null.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("updateSharedNotebook_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (SharedNotebook != null) {
          oprot.WriteFieldBegin(new TField("sharedNotebook", TType.Struct, 2));
          SharedNotebook.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateSharedNotebook_result {
      /// <summary>
      /// An int success at ID 0 with the notebook-style exception order: user 1, not found 2,
      /// system 3.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// Decodes ID 2 as not-found and ID 3 as system, matching createSharedNotebook_result.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("updateSharedNotebook_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class setSharedNotebookRecipientSettings_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// A non-nullable long at ID 2; Read leaves it at 0 when it is absent or sent with a tag
      /// other than I64.
      /// </summary>
      public long SharedNotebookId { get; set; }
      /// <summary>
      /// A nested SharedNotebookRecipientSettings at ID 3, whose nullable bools send only the
      /// settings that are set.
      /// </summary>
      public SharedNotebookRecipientSettings RecipientSettings { get; set; }

      /// <summary>
      /// The token, a 64-bit id and a nested struct; each is accepted only under its own tag.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.I64) SharedNotebookId = iprot.ReadI64();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              if (field.Type == TType.Struct) {
                RecipientSettings = new SharedNotebookRecipientSettings();
                RecipientSettings.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("setSharedNotebookRecipientSettings_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        // SharedNotebookId is written every time, so a default args object sends 0 for it.
        oprot.WriteFieldBegin(new TField("sharedNotebookId", TType.I64, 2));
        oprot.WriteI64(SharedNotebookId);
        oprot.WriteFieldEnd();
        if (RecipientSettings != null) {
          oprot.WriteFieldBegin(new TField("recipientSettings", TType.Struct, 3));
          RecipientSettings.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class setSharedNotebookRecipientSettings_result {
      /// <summary>
      /// An int success with the user 1, not found 2, system 3 exception order.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// Same decoding as updateSharedNotebook_result, under its own struct name.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("setSharedNotebookRecipientSettings_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class sendMessageToSharedNotebookMembers_args {
      public string AuthenticationToken { get; set; }
      public string NotebookGuid { get; set; }
      public string MessageText { get; set; }
      /// <summary>
      /// Recipients is a list of strings at ID 4, after the token, NotebookGuid and MessageText.
      /// </summary>
      public List<string> Recipients { get; set; }

      /// <summary>
      /// Four fields; three are strings and field 4 must carry the List tag.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.String) NotebookGuid = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 3:
              if (field.Type == TType.String) MessageText = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 4:
              // A new list is built from the header count, so a header of 0 gives an empty,
              // non-null Recipients.
              if (field.Type == TType.List) {
                Recipients = new List<string>();
                TList _list = iprot.ReadListBegin();
                for (int _i = 0; _i < _list.Count; ++_i) {
                  string _elem = iprot.ReadString();
                  Recipients.Add(_elem);
                }
                iprot.ReadListEnd();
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
        oprot.WriteStructBegin(new TStruct("sendMessageToSharedNotebookMembers_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (NotebookGuid != null) {
          oprot.WriteFieldBegin(new TField("notebookGuid", TType.String, 2));
          oprot.WriteString(NotebookGuid);
          oprot.WriteFieldEnd();
        }
        if (MessageText != null) {
          oprot.WriteFieldBegin(new TField("messageText", TType.String, 3));
          oprot.WriteString(MessageText);
          oprot.WriteFieldEnd();
        }
        // A null list omits field 4 entirely; an empty one writes a header with count 0.
        if (Recipients != null) {
          oprot.WriteFieldBegin(new TField("recipients", TType.List, 4));
          oprot.WriteListBegin(new TList(TType.String, Recipients.Count));
          foreach (string _iter in Recipients) {
            oprot.WriteString(_iter);
          }
          oprot.WriteListEnd();
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class sendMessageToSharedNotebookMembers_result {
      /// <summary>
      /// An int success with the notebook-style exception order at IDs 1 to 3.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// Decodes ID 2 as not-found and ID 3 as system.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("sendMessageToSharedNotebookMembers_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class listSharedNotebooks_args {
      /// <summary>
      /// Only the token; any other field the sender adds is skipped.
      /// </summary>
      public string AuthenticationToken { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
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
        oprot.WriteStructBegin(new TStruct("listSharedNotebooks_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class listSharedNotebooks_result {
      /// <summary>
      /// Success is a list of SharedNotebook structs under the List tag at ID 0.
      /// </summary>
      public List<SharedNotebook> Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              // Each element is a new SharedNotebook filled by its own Read, Count times.
              if (field.Type == TType.List) {
                Success = new List<SharedNotebook>();
                TList _list = iprot.ReadListBegin();
                for (int _i = 0; _i < _list.Count; ++_i) {
                  SharedNotebook _elem = new SharedNotebook();
                  _elem.Read(iprot);
                  Success.Add(_elem);
                }
                iprot.ReadListEnd();
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("listSharedNotebooks_result"));
        // The header declares Struct elements and Success.Count, and one SharedNotebook.Write
        // follows for each element.
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.List, 0));
          oprot.WriteListBegin(new TList(TType.Struct, Success.Count));
          foreach (SharedNotebook _iter in Success) {
            _iter.Write(oprot);
          }
          oprot.WriteListEnd();
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeSharedNotebooks_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// A list of 64-bit ids, so the element type is I64, not String.
      /// </summary>
      public List<long> SharedNotebookIds { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.List) {
                // A new list for each occurrence of field 2, so a repeated field replaces rather
                // than extends it.
                SharedNotebookIds = new List<long>();
                TList _list = iprot.ReadListBegin();
                for (int _i = 0; _i < _list.Count; ++_i) {
                  // Each element is read with ReadI64, so the list header must declare I64
                  // elements; the element type itself is not checked here.
                  long _elem = iprot.ReadI64();
                  SharedNotebookIds.Add(_elem);
                }
                iprot.ReadListEnd();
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
        oprot.WriteStructBegin(new TStruct("expungeSharedNotebooks_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (SharedNotebookIds != null) {
          oprot.WriteFieldBegin(new TField("sharedNotebookIds", TType.List, 2));
          // The list header declares I64 elements and SharedNotebookIds.Count, matching the
          // ReadI64 calls in Read.
          oprot.WriteListBegin(new TList(TType.I64, SharedNotebookIds.Count));
          foreach (long _iter in SharedNotebookIds) {
            oprot.WriteI64(_iter);
          }
          oprot.WriteListEnd();
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class expungeSharedNotebooks_result {
      /// <summary>
      /// An int success with user, not-found and system exceptions at IDs 1, 2 and 3.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("expungeSharedNotebooks_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class createLinkedNotebook_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// The token at ID 1 and a nested LinkedNotebook at ID 2.
      /// </summary>
      public LinkedNotebook LinkedNotebook { get; set; }

      /// <summary>
      /// Field 2 is decoded through LinkedNotebook.Read, which knows only Guid, ShareName and
      /// Username and skips the rest.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                LinkedNotebook = new LinkedNotebook();
                LinkedNotebook.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("createLinkedNotebook_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (LinkedNotebook != null) {
          oprot.WriteFieldBegin(new TField("linkedNotebook", TType.Struct, 2));
          LinkedNotebook.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class createLinkedNotebook_result {
      /// <summary>
      /// Success is the LinkedNotebook struct, with the notebook-style exception order at IDs 1 to
      /// 3.
      /// </summary>
      public LinkedNotebook Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// Case 2 is not-found and case 3 is system, as in the other shared and linked notebook
      /// results.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.Struct) {
                Success = new LinkedNotebook();
                Success.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("createLinkedNotebook_result"));
        if (Success != null) {
          oprot.WriteFieldBegin(new TField("success", TType.Struct, 0));
          Success.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateLinkedNotebook_args {
      public string AuthenticationToken { get; set; }
      /// <summary>
      /// The LinkedNotebook travels nested at ID 2, as in createLinkedNotebook_args.
      /// </summary>
      public LinkedNotebook LinkedNotebook { get; set; }

      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 1:
              if (field.Type == TType.String) AuthenticationToken = iprot.ReadString();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 2:
              if (field.Type == TType.Struct) {
                LinkedNotebook = new LinkedNotebook();
                LinkedNotebook.Read(iprot);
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
      /// Writes the token and the nested LinkedNotebook, each only when not null.
      /// </summary>
      public void Write(TProtocol oprot)
      {
        oprot.WriteStructBegin(new TStruct("updateLinkedNotebook_args"));
        if (AuthenticationToken != null) {
          oprot.WriteFieldBegin(new TField("authenticationToken", TType.String, 1));
          oprot.WriteString(AuthenticationToken);
          oprot.WriteFieldEnd();
        }
        if (LinkedNotebook != null) {
          oprot.WriteFieldBegin(new TField("linkedNotebook", TType.Struct, 2));
          LinkedNotebook.Write(oprot);
          oprot.WriteFieldEnd();
        }
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }

    public partial class updateLinkedNotebook_result {
      /// <summary>
      /// An int success and the three exceptions in the user, not-found, system order.
      /// </summary>
      public int? Success { get; set; }
      public EDAMUserException UserException { get; set; }
      public EDAMNotFoundException NotFoundException { get; set; }
      public EDAMSystemException SystemException { get; set; }

      /// <summary>
      /// HasValue on Success after Read tells whether an I32 arrived at ID 0.
      /// </summary>
      public void Read(TProtocol iprot)
      {
        iprot.ReadStructBegin();
        while (true) {
          TField field = iprot.ReadFieldBegin();
          if (field.Type == TType.Stop) break;
          switch (field.ID) {
            case 0:
              if (field.Type == TType.I32) Success = iprot.ReadI32();
              else TProtocolUtil.Skip(iprot, field.Type);
              break;
            case 1:
              if (field.Type == TType.Struct) {
                UserException = new EDAMUserException();
                UserException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 2:
              if (field.Type == TType.Struct) {
                NotFoundException = new EDAMNotFoundException();
                NotFoundException.Read(iprot);
              } else {
                TProtocolUtil.Skip(iprot, field.Type);
              }
              break;
            case 3:
              if (field.Type == TType.Struct) {
                SystemException = new EDAMSystemException();
                SystemException.Read(iprot);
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
        oprot.WriteStructBegin(new TStruct("updateLinkedNotebook_result"));
        if (Success.HasValue) {
          oprot.WriteFieldBegin(new TField("success", TType.I32, 0));
          oprot.WriteI32(Success.Value);
          oprot.WriteFieldEnd();
        }
        if (UserException != null) {
          oprot.WriteFieldBegin(new TField("userException", TType.Struct, 1));
          UserException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (NotFoundException != null) {
          oprot.WriteFieldBegin(new TField("notFoundException", TType.Struct, 2));
          NotFoundException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        if (SystemException != null) {
          oprot.WriteFieldBegin(new TField("systemException", TType.Struct, 3));
          SystemException.Write(oprot);
          oprot.WriteFieldEnd();
        }
        // Stop closes the result struct even when no property is set, giving a struct that reads
        // back with all four properties null.
        oprot.WriteFieldStop();
        oprot.WriteStructEnd();
      }
    }
  }
}
