// Stripe checkout stand-in (stubs/PaymentGateways): the script tag's data-amount and data-currency become a
// "Pay" button in its form; the payment is confirmed at the stand-in, which declines it unless a test set it
// paid, and only then is the form submitted with stripeToken.
(function () {
  var gateway = '%GATEWAY%', tag = document.currentScript, form = tag.closest('form');
  function post(path, body) {
    return fetch(gateway + path, { method: 'POST', headers: { 'Content-Type': 'application/json' }, body: JSON.stringify(body || {}) })
      .then(function (r) { return r.json().then(function (j) { if (!r.ok) { throw new Error(j.description); } return j; }); });
  }
  var button = document.createElement('button'), note = document.createElement('div');
  button.textContent = 'Pay with Card';
  tag.parentNode.insertBefore(button, tag); tag.parentNode.insertBefore(note, tag);
  button.onclick = function (e) {
    e.preventDefault();
    post('/v1/payment_intents', { amount: tag.getAttribute('data-amount'), currency: tag.getAttribute('data-currency') })
      .then(function (p) { return post('/v1/payment_intents/' + p.id + '/confirm'); })
      .then(function (p) {
        var token = document.createElement('input');
        token.type = 'hidden'; token.name = 'stripeToken'; token.value = p.id;
        form.appendChild(token); form.submit();
      }).catch(function (err) { note.textContent = err.message; });
  };
})();
