// Stands in for the API server that run.bat starts beside the request window: one node process
// listening on localhost:3000 and :1337 that answers every request with JSON built from it.
const http = require('http');

function answer(req, res) {
  const chunks = [];
  req.on('data', (c) => chunks.push(c));
  req.on('end', () => {
    const body = Buffer.concat(chunks).toString('utf8');
    const reply = JSON.stringify({ method: req.method, path: req.url, body: body });
    console.log(`${req.socket.localPort} ${reply}`);
    res.writeHead(200, { 'Content-Type': 'application/json' });
    res.end(reply);
  });
}

for (const port of [3000, 1337]) {
  http.createServer(answer).listen(port, () => console.log(`listening on ${port}`));
}
