/*
 * Turns an expression string into a tree of FunctionNode objects with a character-by-character
 * state machine. Parse feeds each character to the handler for the current State, and the handlers
 * collect text in the shared buffer and turn it into constant, series-argument or function nodes.
 * Opening a function bracket makes Parse call itself once for each argument, sharing the position
 * field, so the inner call stops on the separator or closing bracket and the outer call reads that
 * character. Name errors are recorded in errorMessage instead of thrown, while syntax problems
 * come back as a ParseResult. SetExpression must run before each Parse to reset that shared state.
 */
using System;
using System.Text;
using System.Collections;
using System.Globalization;

namespace Nevron.Chart.Functions
{
	internal class ExpressionParser
	{
		// constants
		public const char ccDecimalSeparator	= '.';
		public const char ccOpenBracket			= '(';
		public const char ccCloseBracket		= ')';
		public const char ccMinusSign			=	'-';
		public const char ccArgumentSeparator	= ';';
		public const char ccArgOpen				= '{';
		public const char ccArgClose			= '}';
		public const char ccUnderscore			= '_';
		
		
		// table of functions
		internal static SortedList FunctionRegistry;

		// error message
		internal String errorMessage;

		// data members
		private String			expression;
		/// <summary>
		/// Index of the character being read; nested Parse calls share it, so after an inner call
		/// it points at the character that stopped it.
		/// </summary>
		private int				position;
		/// <summary>
		/// Text of the token being read; each Create method empties it after building a node.
		/// </summary>
		private StringBuilder	buffer;
		/// <summary>
		/// Searched by name in CreateArgumentNode, so SetExpression must set it before parsing.
		/// </summary>
		private NArgumentCollection arguments;

		// lexer states
		enum State
		{
			ConstDigit1,		// [digit^] | [^digit]
			ConstDigit2,		// digit[digit^]
			ConstMinus,			// -[digit^] | -[.^]
			ConstPoint,			// [.^]
			IdentifierSymbol,	// identifier
			SpecialArg,			// {...,^}
			SpecialArgClosed,	// {...}
			CloseBracket,		// )
			Operand,			// operand[,^ ]
			Space,				// token[ ^]
			Idle,				// [^token]
			End,				// [^]#0
			Error				// $
		}
	
		// static constructor
		static ExpressionParser()
		{
			// Maps each function name, matched as typed, to the node type that CreateFunctionNode
			// instantiates through Activator, so each type needs a parameterless constructor.
			FunctionRegistry = new SortedList();
			FunctionRegistry.Add("ADD", typeof(SumFunction)); 
			FunctionRegistry.Add("SUB", typeof(SubtractFunction));
			FunctionRegistry.Add("MUL", typeof(ProductFunction)); 
			FunctionRegistry.Add("DIV", typeof(DivideFunction));
			FunctionRegistry.Add("POW", typeof(PowerFunction));
			FunctionRegistry.Add("ABS", typeof(AbsoluteFunction));
			FunctionRegistry.Add("HIGH", typeof(MaxFunction)); 
			FunctionRegistry.Add("LOW", typeof(MinFunction)); 
			FunctionRegistry.Add("COUNT", typeof(CountFunction)); 
			FunctionRegistry.Add("AVERAGE", typeof(AverageFunction));
			FunctionRegistry.Add("MEDIAN", typeof(MedianFunction));
			FunctionRegistry.Add("BETA", typeof(BetaFunction));
			FunctionRegistry.Add("GAMMA", typeof(GammaFunction));
			FunctionRegistry.Add("COVARIANCE", typeof(CovarianceFunction));
			FunctionRegistry.Add("CORRELATION", typeof(CorrelationFunction));
			FunctionRegistry.Add("SUM", typeof(WindowSumFunction));
			FunctionRegistry.Add("MIN", typeof(WindowMinFunction));
			FunctionRegistry.Add("MAX", typeof(WindowMaxFunction));
			FunctionRegistry.Add("CUMSUM", typeof(RunningSumFunction));
			FunctionRegistry.Add("STDDEV", typeof(StandardDeviationFunction));
			FunctionRegistry.Add("EXPAVG", typeof(ExponentialSmoothingFunction));
			FunctionRegistry.Add("SMA", typeof(MovingAverageNode));
			FunctionRegistry.Add("WMA", typeof(WindowedRankNode));
			FunctionRegistry.Add("EMA", typeof(SimpleSmoothedNode));
			FunctionRegistry.Add("MMA", typeof(ExponentialSmoothedNode));
			FunctionRegistry.Add("MOMENTUM", typeof(MomentumNode));
			FunctionRegistry.Add("MOMENTUMDIV", typeof(RateOfChangeNode));
			FunctionRegistry.Add("STOCHASTIC", typeof(StochasticOscillatorNode));
			FunctionRegistry.Add("RSI", typeof(RelativeStrengthNode));
			FunctionRegistry.Add("CCI", typeof(CommodityChannelIndexFunction));
			FunctionRegistry.Add("DPO", typeof(DetrendedPriceFunction));
			FunctionRegistry.Add("PERFORMANCE", typeof(RelativeChangeFunction));
			FunctionRegistry.Add("WILLIAMSR", typeof(RangeDifferenceFunction));
			FunctionRegistry.Add("RCH", typeof(PercentChangeFunction));
			FunctionRegistry.Add("BOLLINGER", typeof(UpperBandNode));
			FunctionRegistry.Add("TR", typeof(TrueRangeNode));
			FunctionRegistry.Add("DI_POS", typeof(DirectionalMovementNode));
			FunctionRegistry.Add("DI_NEG", typeof(MinusDirectionalNode));
			FunctionRegistry.Add("DMI", typeof(DirectionalIndexNode));
			FunctionRegistry.Add("ACCDIST", typeof(CumulativeSlopeFunction));
			FunctionRegistry.Add("MEDIANPRICE", typeof(MidpointNode));
			FunctionRegistry.Add("TYPICALPRICE", typeof(TypicalPriceNode));
			FunctionRegistry.Add("WEIGHTEDCLOSE", typeof(WeightedClosePriceNode));
			FunctionRegistry.Add("EMV", typeof(EaseOfMovementFunction));
			FunctionRegistry.Add("NVI", typeof(NegativeVolumeIndexFunction));
			FunctionRegistry.Add("PVI", typeof(PositiveVolumeIndexFunction));
			FunctionRegistry.Add("OBV", typeof(OnBalanceVolumeFunction));
			FunctionRegistry.Add("PVT", typeof(PriceVolumeTrendFunction));
			FunctionRegistry.Add("MFI", typeof(RelativeStrengthIndexFunction));
			FunctionRegistry.Add("CHOSC", typeof(CumulativeRatioFunction));
			FunctionRegistry.Add("MI", typeof(TrueStrengthIndexFunction));
			FunctionRegistry.Add("TRIX", typeof(TripleSmoothedRocFunction));
			FunctionRegistry.Add("VCH", typeof(PercentDifferenceFunction));
			FunctionRegistry.Add("ENV", typeof(PercentEnvelopeNode));
		}

		internal ExpressionParser()
		{
			buffer = new StringBuilder();
			expression = "";
			errorMessage = "";
			position = 0;
			arguments = null;
		}

		/// <summary>
		/// Clears the buffer, error text and position so the same parser can be reused for a new
		/// expression.
		/// </summary>
		internal void SetExpression(String sExpr, NArgumentCollection args)
		{
			buffer.Remove(0, buffer.Length);
			expression = sExpr;
			arguments = args;
			errorMessage = "";
			position = 0;
		}

		/// <summary>
		/// Runs the state machine from the current position and hands the node it builds back
		/// through node. It returns NoError when the text ends in an accepting state and BadEnd
		/// when it ends in any other state. On a character no handler accepts, it returns GoodBreak
		/// or BadBreak, depending on whether a complete token was read before it, and leaves
		/// position on that character.
		/// </summary>
		internal ParseResult Parse(ref FunctionNode node)
		{
			State state = State.Idle;
			State next = State.Error;
			while(position < expression.Length)
			{
				next = HandleState(expression[position], ref node, state);
				if (next == State.Error)
				{
					// A break is good only after a finished token, so a nested Parse stopped by
					// ';' or ')' after 'a' reports GoodBreak, while one stopped straight after '('
					// or '-' reports BadBreak.
					if (IsBadBreakState(state) == true)
						return ParseResult.BadBreak;
					else
						return ParseResult.GoodBreak;
				}
				state = next;
				position++;
			}
			// The end of text is fed in as '\0' so the last token is still turned into a node;
			// only End counts as success.
			next = HandleState('\0', ref node, state);
			if (next != State.End)
				return ParseResult.BadEnd;
			return ParseResult.NoError;
		}

		// state handlers
		private State HandleState(char c, ref FunctionNode node, State current)
		{
			State state = current;
			switch(state)
			{
				case State.ConstDigit1:
					return OnConstDigit1(c, ref node);
				case State.ConstDigit2:
					return OnConstDigit2(c, ref node);
				case State.ConstMinus:
					return OnConstMinus(c, ref node);
				case State.ConstPoint:
					return OnConstPoint(c, ref node);
				case State.IdentifierSymbol:
					return OnIdentifier(c, ref node);
				case State.CloseBracket:
					return OnCloseBracket(c, ref node);
				case State.Operand:
					return OnOperand(c, ref node);
				case State.SpecialArg:
					return OnSpecialArg(c, ref node);
				case State.SpecialArgClosed:
					return OnSpecialArgClosed(c, ref node);
				case State.Space:
					return OnSpace(c, ref node);
				case State.Idle:
					return OnIdle(c, ref node);
			}
			// End and Error have no handler, so any character after them is rejected.
			return State.Error;
		}
		/// <summary>
		/// Reads digits before any decimal point and moves to fraction digits on '.'. Any other
		/// character first turns the buffer into a constant, then ends, pauses at whitespace or
		/// breaks.
		/// </summary>
		private State OnConstDigit1(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsDigit(c)) 
			{
				AppendChar(c);
				state = State.ConstDigit1;
			}
			else if (c == ccDecimalSeparator) 
			{
				AppendChar(c);
				state = State.ConstPoint;
			}
			else if (c == '\0') 
			{
				CreateConstantNode(ref node);
				state = State.End;
			}
			else if (char.IsWhiteSpace(c)) 
			{
				CreateConstantNode(ref node);
				state = State.Space;
			}
			else 
			{
				CreateConstantNode(ref node);
				state = State.Error;
			}
			return state;
		}
		/// <summary>
		/// Reads fraction digits after the point; a second '.' breaks here, so "1.2.3" stops after
		/// building the constant 1.2.
		/// </summary>
		private State OnConstDigit2(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsDigit(c)) 
			{
				AppendChar(c);
				state = State.ConstDigit2;
			}
			else if (c == '\0') 
			{
				CreateConstantNode(ref node);
				state = State.End;
			}
			else if (char.IsWhiteSpace(c)) 
			{
				CreateConstantNode(ref node);
				state = State.Space;
			}
			else 
			{
				CreateConstantNode(ref node);
				state = State.Error;
			}
			return state;
		}
		/// <summary>
		/// After a leading '-' only a digit or '.' may follow; no node is built here, so a lone '-'
		/// is a bad break.
		/// </summary>
		private State OnConstMinus(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsDigit(c)) 
			{
				AppendChar(c);
				state = State.ConstDigit1;
			}
			else if (c == ccDecimalSeparator) 
			{
				AppendChar(c);
				state = State.ConstPoint;
			}
			return state;
		}
		/// <summary>
		/// A point must be followed by a digit, so "5." and "." are rejected while ".5" is read as
		/// 0.5.
		/// </summary>
		private State OnConstPoint(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsDigit(c)) 
			{
				AppendChar(c);
				state = State.ConstDigit2;
			}
			return state;
		}
		/// <summary>
		/// An identifier followed by '(' becomes a function call, and followed by anything else it
		/// is taken as a series argument name; letters, digits and '_' after the first letter all
		/// belong to the name.
		/// </summary>
		private State OnIdentifier(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsLetter(c) || char.IsDigit(c) || c == ccUnderscore) 
			{
				AppendChar(c);
				state = State.IdentifierSymbol;
			}
			else if (c == ccOpenBracket) 
			{
				CreateFunctionNode(ref node);
				state = State.Operand;
			}
			else if (c == '\0') 
			{
				CreateArgumentNode(ref node);
				state = State.End;
			}
			else if (char.IsWhiteSpace(c)) 
			{
				CreateArgumentNode(ref node);
				state = State.Space;
			}
			else 
			{
				CreateArgumentNode(ref node);
				state = State.Error;
			}
			return state;
		}
		/// <summary>
		/// After a closing bracket only whitespace or the end is accepted; any other character
		/// breaks, which lets an enclosing call read a following ';' or ')'.
		/// </summary>
		private State OnCloseBracket(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (c == '\0') 
			{
				state = State.End;
			}
			else if (char.IsWhiteSpace(c)) 
			{
				state = State.Space;
			}
			return state;
		}
		/// <summary>
		/// Parses one function argument by calling Parse recursively at the current position,
		/// ignoring c, and adds the child it builds. The inner call must stop with GoodBreak on a
		/// character still in the text, and that character decides the next state. For "ADD(a;2)"
		/// the call started at 'a' stops on ';', giving Operand again, and the next one builds 2
		/// and stops on ')', giving CloseBracket. An empty argument, as in "ADD()", breaks badly in
		/// Idle and fails.
		/// </summary>
		private State OnOperand(char c, ref FunctionNode node)
		{
			State state = State.Error;
			FunctionNode child = null;
			ParseResult result = Parse(ref child);
			if (child != null)
				node.Children.Add(child);
			if (position >= expression.Length)
				state = State.Error;
			else if (result != ParseResult.GoodBreak)
				state = State.Error;
			else 
			{	
				c = expression[position];
				if (c == ccCloseBracket) 
					state = State.CloseBracket;
				else if (c == ccArgumentSeparator) 
					state = State.Operand;
				else 
					state = State.Error;
			}
			return state;
		}
		/// <summary>
		/// Whitespace after a finished token may only lead to more whitespace or the end; any other
		/// character breaks, so "a ;" inside a call still hands ';' to OnOperand.
		/// </summary>
		private State OnSpace(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsWhiteSpace(c)) 
			{
				state = State.Space;
			}
			else if (c == '\0') 
			{
				state = State.End;
			}
			return state;
		}
		/// <summary>
		/// Chooses the token kind from its first character; leading whitespace is skipped, and a
		/// digit can never start an identifier.
		/// </summary>
		private State OnIdle(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (char.IsLetter(c) || c == ccUnderscore) 
			{
				AppendChar(c);
				state = State.IdentifierSymbol;
			}
			else if (c == ccArgOpen) 
			{
				state = State.SpecialArg;
			}
			else if (char.IsDigit(c)) 
			{
				AppendChar(c);
				state = State.ConstDigit1;
			}
			else if (c == ccMinusSign) 
			{
				AppendChar(c);
				state = State.ConstMinus;
			}
			else if (c == ccDecimalSeparator) 
			{
				AppendChar(c);
				state = State.ConstPoint;
			}
			else if (char.IsWhiteSpace(c)) 
			{
				state = State.Idle;
			}
			else 
			{
				state = State.Error;
			}
			return state;
		}
		/// <summary>
		/// Collects every character up to '}' as an argument name, so names in braces may hold
		/// spaces and symbols; the braces themselves are not stored. Reaching the end first is an
		/// error.
		/// </summary>
		private State OnSpecialArg(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (c == '\0') 
			{
				state = State.Error;
			}
			else if (c == ccArgClose) 
			{
				CreateArgumentNode(ref node);
				state = State.SpecialArgClosed;
			}
			else 
			{
				AppendChar(c);
				state = State.SpecialArg;
			}
			return state;
		}
		/// <summary>
		/// Like a closing bracket, a braced name may only be followed by whitespace or the end.
		/// </summary>
		private State OnSpecialArgClosed(char c, ref FunctionNode node)
		{
			State state = State.Error;
			if (c == '\0') 
			{
				state = State.End;
			}
			else if (char.IsWhiteSpace(c)) 
			{
				state = State.Space;
			}
			return state;
		}

		// lexer semantic actions 
		private void CreateConstantNode(ref FunctionNode node)
		{
			// create constant node
			ConstantNode constant = new ConstantNode();
			// The buffer holds only digits, at most one '.' and an optional leading '-', and the
			// invariant culture keeps '.' as the decimal separator whatever the current culture.
			constant.value = double.Parse(buffer.ToString(), NumberStyles.AllowLeadingSign | NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture.NumberFormat); 
			node = constant;
			buffer.Remove(0, buffer.Length);
		}
		/// <summary>
		/// An unknown name still yields a node, with a null source, but records an error that
		/// BuildTree turns into an exception.
		/// </summary>
		private void CreateArgumentNode(ref FunctionNode node)
		{
			// create identifier node
			String str = buffer.ToString();
			SeriesArgumentNode argument = new SeriesArgumentNode();
			argument.source = arguments.FindByName(str);
			if (argument.source == null) 
			{
				SetError("Invalid argument name: ", str);
			}
			node = argument;
			buffer.Remove(0, buffer.Length);
		}

		/// <summary>
		/// An unknown function name gets a CompositeNode placeholder so that parsing of its
		/// arguments can go on; the recorded error is reported afterwards.
		/// </summary>
		private void CreateFunctionNode(ref FunctionNode node)
		{
			String str = buffer.ToString();
			Type type = FunctionRegistry[str] as Type;
			if (type != null) 
			{
				node = (FunctionNode)System.Activator.CreateInstance(type);
			}
			else 
			{
				node = new CompositeNode();
				SetError("Invalid Function Name: ", str);
			}
			buffer.Remove(0, buffer.Length);
		}
		/// <summary>
		/// Keeps only the first error, so the message names the first bad name in the text.
		/// </summary>
		private void SetError(String message, String detail)
		{
			if (errorMessage.Length == 0)
				errorMessage = message + detail;
		}
		private void AppendChar(char c)
		{
			buffer.Append(c);
		}
		// helpers
		private static bool IsBadBreakState(State st)
		{
			// States in which no token is complete: nothing read yet, a function argument that
			// failed, or a number that is only '-' or a trailing point.
			if (st == State.Idle)
				return true;
			else if (st == State.Operand)
				return true;
			else if (st == State.ConstMinus)
				return true;
			else if (st == State.ConstPoint)
				return true;
			return false;
		}
	}
}
