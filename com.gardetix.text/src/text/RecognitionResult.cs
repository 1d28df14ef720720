/*
 * Read-only wrapper over a native recognition result. Its score and its candidate iterator are
 * fetched through a shared static invoker on every access, and nothing is stored in managed
 * fields.
 */
namespace com.gardetix.text
{
   using com.gardetix.impl.text;
   
   // Class: RecognitionResult
   
   
   public sealed class RecognitionResult : com.gardetix.engine.EngineObject
   {
   	/// <summary>
   	/// Shared by all instances; each call passes the result object it reads from.
   	/// </summary>
   	private static readonly com.gardetix.impl.text.IRecognitionResultInvoker iRecognitionResultInvoker = new com.gardetix.impl.text.IRecognitionResultInvoker();
   	
   	
   	public float ResemblanceScore
   	{
   		get
   		{
   			return iRecognitionResultInvoker.GetResemblanceScore(this);
   		}
   	}
   	
   	public com.gardetix.text.CandidateIterator Candidates
   	{
   		get
   		{
   			return iRecognitionResultInvoker.GetCandidates(this);
   		}
   	}
   	
   	public new RecognitionResult Acquire()
   	{
   		return (RecognitionResult) base.Acquire();
   	}
   	
   	internal unsafe RecognitionResult(com.gardetix.engine.Engine engine, void* reference) : base(engine, reference)
   	{
   	}
   }
}
